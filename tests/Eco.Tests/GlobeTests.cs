using System.Linq;
using Eco.Gameplay.Components;
using Eco.Gameplay.Interactions;
using Eco.Gameplay.Objects;
using Eco.Gameplay.Players;
using Eco.Mods.TechTree;
using Eco.Shared.Math;
using Eco.Simulation.Time;
using Xunit;

namespace Eco.Tests
{
    /// <summary>The mod's classes as the stand-in server joins them: placed, initialized, ticked, clicked.</summary>
    public class GlobeTests
    {
        /// <summary>
        /// xUnit builds a new class instance for each test, so every test gets a fresh Alice,
        /// logged in at x 10, z 20.
        /// </summary>
        private readonly User alice = new() { Name = "Alice", Position = new Vector3(10, 0, 20), LoggedIn = true };

        public GlobeTests()
        {
            WorldObjectManager.All.Clear();
            UserManager.Users.Clear();
            UserManager.Users.Add(alice);
        }

        private GlobeObject PlaceGlobe(User statueCreator = null)
        {
            WorldObjectManager.Place<EckoStatueObject>(new Vector3(985, 0, 20), statueCreator);
            return WorldObjectManager.Place<GlobeObject>(alice.Position, alice);
        }

        private static void PassHour()
        {
            WorldTime.Advance(3600);
            WorldObjectManager.Tick();
        }

        private static InteractResult RightClick(GlobeObject globe) => globe.OnActRight(new InteractionContext());

        [Fact]
        public void RecipeIsRegisteredAtSawmill()
        {
            var recipe = new GlobeRecipe();
            Assert.Contains(recipe, CraftingComponent.Recipes[typeof(SawmillObject)]);
            Assert.Equal("100 LumberItem, 50 BoardItem, 200 PaperItem, 50 GoldIngotItem", string.Join(", ", recipe.Ingredients.AsEnumerable()));
        }

        [Fact]
        public void RightClickBeforeHourFails()
        {
            var globe = PlaceGlobe();
            // Half of the 3600 seconds that PassHour uses, which the expected message reports as
            // 50%.
            WorldTime.Advance(1800);
            WorldObjectManager.Tick();
            // InteractResult is a record, so this compares both Kind and Message.
            Assert.Equal(InteractResult.Failure(new("Not ready. Loading: 50%")), RightClick(globe));
        }

        [Fact]
        public void RightClickAfterHourTellsDistanceAndReloads()
        {
            var globe = PlaceGlobe();
            PassHour();
            Assert.Equal(InteractResult.Success, RightClick(globe));
            Assert.Contains("Alice is currently Super Hot !!!", alice.Chat.Last());
            // A second click right after a successful one reports loading restarted at 0%.
            Assert.Equal("Not ready. Loading: 0%", RightClick(globe).Message);

            // From x 400 the wrapped distance is min(585, 415) = 415 blocks, far enough to turn
            // the message cold.
            alice.Position = new Vector3(400, 0, 20);
            PassHour();
            Assert.Equal(InteractResult.Success, RightClick(globe));
            Assert.Contains("Alice is currently Super Cold..", alice.Chat.Last());
        }

        [Fact]
        public void NoStatueLeftThatServerPlaced()
        {
            // With Alice as creator, no statue in the world has a null creator.
            var globe = PlaceGlobe(statueCreator: alice);
            PassHour();
            Assert.Equal("Ecko Statue has already been found !", RightClick(globe).Message);
        }

        [Fact]
        public void NobodyLoggedInFails()
        {
            var globe = PlaceGlobe();
            alice.LoggedIn = false;
            PassHour();
            Assert.Equal("Error ! No user connected. Strange no ?", RightClick(globe).Message);
        }

        [Fact]
        public void IsClickedClearsAfterMoreThanTenTicks()
        {
            var globe = PlaceGlobe();
            PassHour();
            RightClick(globe);
            var component = globe.GetComponent<LocateEckoComponent>();
            // PassHour already ticked once before the click, so these are ten more ticks after it,
            // and the eleventh clears the flag.
            for (int i = 0; i < 10; i++) WorldObjectManager.Tick();
            Assert.True(component.IsClicked);
            WorldObjectManager.Tick();
            Assert.False(component.IsClicked);
            Assert.Equal(false, globe.AnimatedStates["IsClicked"]);
        }

        [Fact]
        public void RotationSpeedRisesAfterHour()
        {
            var globe = PlaceGlobe();
            Assert.Equal(1f, globe.AnimatedStates["RotationSpeed"]);
            PassHour();
            Assert.Equal(10f, globe.AnimatedStates["RotationSpeed"]);
        }
    }
}
