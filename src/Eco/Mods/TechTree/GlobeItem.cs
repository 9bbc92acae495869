/*
 * Defines the placeable Globe item, its housing value and the sawmill recipe that crafts it. The
 * item's tooltip and the placed object share one housing definition through the static HousingVal.
 * The recipe registers itself with the sawmill when it is constructed.
 */
using Eco.Gameplay.Components;
using Eco.Gameplay.DynamicValues;
using Eco.Gameplay.Housing;
using Eco.Gameplay.Interactions;
using Eco.Gameplay.Players;
using Eco.Gameplay.Skills;
using Eco.Gameplay.Systems.Tooltip;
using Eco.Gameplay.Items;
using Eco.Shared.Items;
using Eco.Shared.Math;
using Eco.Shared.Localization;
using Eco.Shared.Networking;
using Eco.Shared.Serialization;
using Eco.Shared.Utils;
using Eco.Shared.View;
using Eco.Shared.Services;
using Eco.Gameplay.Civics.Laws;
using Eco.Gameplay.Modules;
using Eco.Gameplay.Minimap;
using Eco.Gameplay.Property;
using Eco.Gameplay.Pipes.Gases;
using Eco.Gameplay.Pipes.LiquidComponents;
using Eco.Gameplay.Systems.TextLinks;
using Eco.Gameplay.Items.Recipes;
using Eco.Gameplay.Skills.Talents;

namespace Eco.Mods.TechTree
{
    using Gameplay.Systems.Tooltip;

    [Serialized]
    public class GlobeItem : WorldObjectItem<GlobeObject>
    {
        public override LocString DisplayName { get { return Localizer.DoStr("Globe"); } }
        public override LocString DisplayDescription { get { return Localizer.DoStr("A globe that hides a deep secret..."); } }

        [TooltipChildren] public HousingValue HousingTooltip { get { return HousingVal; } }
        /// <summary>
        /// Builds a new HousingValue on each access: 5 points in General, counted under the Globe
        /// room limit, with a 0.1 diminishing return. GlobeObject.Initialize applies this same
        /// value to its HousingComponent, so changes here affect both the tooltip and the placed
        /// object.
        /// </summary>
        [TooltipChildren] public static HousingValue HousingVal { get { return new HousingValue()
                {
                    Category = "General",
                    Val = 5,
                    TypeForRoomLimit = "Globe",
                    DiminishingReturnPercent = 0.1f,
                }; }
        }
    }

    /// <summary>
    /// Crafting is gated behind the lumber skill at level 5.
    /// </summary>
    [RequiresSkill(typeof(LumberSkill), 5)]
    public class GlobeRecipe : Recipe
    {
        public GlobeRecipe()
        {
            this.Products = new CraftingElement[]
            {
                new CraftingElement<GlobeItem>(1)
            };
            this.Ingredients = new CraftingElement[]
            {
                new CraftingElement<LumberItem>(100),
                new CraftingElement<BoardItem>(50),
                new CraftingElement<PaperItem>(200),
                new CraftingElement<GoldIngotItem>(50)
            };
            this.ExperienceOnCraft = 20;
            // Base craft time is 300. The lumber skill and the two lumber speed talents are passed
            // as the factors that modify it.
            this.CraftMinutes = CreateCraftTimeValue(typeof(GlobeRecipe), Item.Get<GlobeItem>().UILink(), 300f, typeof(LumberSkill), typeof(LumberFocusedSpeedTalent), typeof(LumberParallelSpeedTalent));
            this.Initialize(Localizer.DoStr("Globe"), typeof(GlobeRecipe));

            // Registers this recipe on the sawmill so it can be crafted there.
            CraftingComponent.AddRecipe(typeof(SawmillObject), this);
        }
    }
}
