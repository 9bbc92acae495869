// Stands in for the Eco server: world objects and their components, players, chat, items and
// recipes, only the members that the mod in src/Eco and the example use.
using System;
using System.Collections.Generic;
using System.Linq;
using Eco.Gameplay.Housing;
using Eco.Gameplay.Interactions;
using Eco.Gameplay.Items.Recipes;
using Eco.Gameplay.Objects;
using Eco.Gameplay.Players;
using Eco.Shared.Localization;
using Eco.Shared.Math;
using Eco.Shared.Services;

namespace Eco.Gameplay.Objects
{
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class RequireComponent : Attribute
    {
        public Type ComponentType { get; }

        public RequireComponent(Type componentType) => ComponentType = componentType;
    }

    public record BlockOccupancy(Vector3i Offset);

    public abstract class WorldObject
    {
        private static readonly Dictionary<Type, List<BlockOccupancy>> Occupancies = new();
        private readonly List<WorldObjectComponent> components = new();

        public Vector3 Position { get; private set; }
        public Player Creator { get; private set; }
        public Dictionary<string, object> AnimatedStates { get; } = new();
        public virtual LocString DisplayName => Localizer.DoStr(GetType().Name);

        protected static void AddOccupancy<T>(List<BlockOccupancy> occupancy) where T : WorldObject => Occupancies[typeof(T)] = occupancy;

        public T GetComponent<T>() where T : WorldObjectComponent => components.OfType<T>().FirstOrDefault();

        public void SetAnimatedState(string name, object value) => AnimatedStates[name] = value;

        /// <summary>Adds the components that [RequireComponent] names, then initializes the object.</summary>
        internal void Place(Vector3 position, User creator)
        {
            Position = position;
            Creator = new Player(creator);
            foreach (RequireComponent required in GetType().GetCustomAttributes(typeof(RequireComponent), true))
            {
                var component = (WorldObjectComponent)Activator.CreateInstance(required.ComponentType);
                component.Parent = this;
                components.Add(component);
            }
            Initialize();
        }

        protected virtual void Initialize()
        {
            foreach (var component in components) component.Initialize();
        }

        public virtual void Tick()
        {
            foreach (var component in components) component.Tick();
        }

        public virtual InteractResult OnActLeft(InteractionContext context) => InteractResult.NoOp;

        public virtual InteractResult OnActRight(InteractionContext context) => InteractResult.NoOp;
    }

    public abstract class WorldObjectComponent
    {
        public WorldObject Parent { get; internal set; }

        public virtual void Initialize() { }

        public virtual void Tick() { }
    }

    public static class WorldObjectManager
    {
        public static List<WorldObject> All { get; } = new();

        /// <summary>Places a new T; a null creator is the server itself.</summary>
        public static T Place<T>(Vector3 position, User creator) where T : WorldObject, new()
        {
            var placed = new T();
            All.Add(placed);
            placed.Place(position, creator);
            return placed;
        }

        public static void Tick()
        {
            foreach (var worldObject in All.ToList()) worldObject.Tick();
        }
    }
}

namespace Eco.Gameplay.Interactions
{
    /// <summary>
    /// Empty in this stub, while Eco's interaction context carries the acting player and what they
    /// hold or target.
    /// </summary>
    public class InteractionContext { }

    public record InteractResult(string Kind, string Message = "")
    {
        public static readonly InteractResult Success = new("Success"), NoOp = new("NoOp");

        public static InteractResult Failure(LocString message) => new("Failure", message.Text);

        public override string ToString() => Message == "" ? Kind : $"{Kind}: {Message}";
    }
}

namespace Eco.Gameplay.Players
{
    public class User
    {
        public string Name { get; init; }
        public bool LoggedIn { get; set; }
        public Vector3 Position { get; set; }
        public List<string> Chat { get; } = new();
    }

    public record Player(User User);

    public static class UserManager
    {
        public static List<User> Users { get; } = new();
    }
}

namespace Eco.Gameplay.Systems.Chat
{
    public static class ChatManager
    {
        /// <summary>Every logged-in player gets the line; the mod passes false for flag, which the stand-in does not use.</summary>
        public static void ServerMessageToAll(LocString message, bool flag, DefaultChatTags tag, ChatCategory category)
        {
            foreach (var user in UserManager.Users.Where(user => user.LoggedIn)) user.Chat.Add(message.Text);
            Console.WriteLine($"[{tag}/{category}] {message}");
        }
    }
}

namespace Eco.Gameplay.Components
{
    public class HousingComponent : WorldObjectComponent
    {
        public HousingValue Value { get; private set; }

        public void Set(HousingValue value) => Value = value;
    }

    public class SolidGroundComponent : WorldObjectComponent { }

    public class CraftingComponent : WorldObjectComponent
    {
        /// <summary>What each crafting table can craft.</summary>
        public static Dictionary<Type, List<Recipe>> Recipes { get; } = new();

        public static void AddRecipe(Type table, Recipe recipe)
        {
            if (!Recipes.TryGetValue(table, out var recipes)) Recipes[table] = recipes = new();
            recipes.Add(recipe);
        }
    }
}

namespace Eco.Gameplay.Components.Auth
{
    public class PropertyAuthComponent : WorldObjectComponent { }
}

namespace Eco.Gameplay.Housing
{
    public class HousingValue
    {
        public string Category { get; set; }
        public float Val { get; set; }
        public string TypeForRoomLimit { get; set; }
        public float DiminishingReturnPercent { get; set; }
    }
}

namespace Eco.Gameplay.Items
{
    public interface IRepresentsItem
    {
        Type RepresentedItemType { get; }
    }

    public class Item
    {
        /// <summary>
        /// Eco hands back the single registered instance of T, while this stub builds a new T on
        /// every call.
        /// </summary>
        public static T Get<T>() where T : Item, new() => new T();

        public virtual LocString DisplayName => Localizer.DoStr(GetType().Name);
        public virtual LocString DisplayDescription => Localizer.DoStr("");

        /// <summary>
        /// Eco wraps the name in a clickable link, while this stub gives back the bare display
        /// name.
        /// </summary>
        public LocString UILink() => DisplayName;
    }

    public class WorldObjectItem<T> : Item where T : WorldObject { }
}

namespace Eco.Gameplay.Items.Recipes
{
    public class CraftingElement
    {
        public Type ItemType { get; protected init; }
        public int Quantity { get; protected init; }

        public override string ToString() => $"{Quantity} {ItemType.Name}";
    }

    public class CraftingElement<T> : CraftingElement where T : Items.Item
    {
        public CraftingElement(int quantity) => (ItemType, Quantity) = (typeof(T), quantity);
    }

    public class Recipe
    {
        public CraftingElement[] Products { get; set; }
        public CraftingElement[] Ingredients { get; set; }
        public float ExperienceOnCraft { get; set; }
        public float CraftMinutes { get; set; }
        public LocString DisplayName { get; private set; }

        /// <summary>The stand-in has no skills or talents to shorten it: the time is the base minutes.</summary>
        protected static float CreateCraftTimeValue(Type recipe, LocString item, float minutes, Type skill, params Type[] talents) => minutes;

        protected void Initialize(LocString displayName, Type recipe) => DisplayName = displayName;
    }
}

namespace Eco.Gameplay.Skills
{
    public class RequiresSkillAttribute : Attribute
    {
        /// <summary>
        /// The skill and level are dropped here, so no recipe is gated by skill as it is in Eco.
        /// </summary>
        public RequiresSkillAttribute(Type skill, int level) { }
    }
}

namespace Eco.Gameplay.Systems.Tooltip
{
    public class TooltipChildrenAttribute : Attribute { }
}

namespace Eco.Gameplay.Blocks { }
namespace Eco.Gameplay.Civics.Laws { }
namespace Eco.Gameplay.Civics.Objects { }
namespace Eco.Gameplay.DynamicValues { }
namespace Eco.Gameplay.Minimap { }
namespace Eco.Gameplay.Modules { }
namespace Eco.Gameplay.Pipes.Gases { }
namespace Eco.Gameplay.Pipes.LiquidComponents { }
namespace Eco.Gameplay.Property { }
namespace Eco.Gameplay.Skills.Talents { }
namespace Eco.Gameplay.Systems.TextLinks { }
