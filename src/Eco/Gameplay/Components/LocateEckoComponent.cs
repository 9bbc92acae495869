/*
 * Tracks a cooldown on a world object and, once it is fully charged, lets an interaction announce
 * to all players how far a randomly chosen logged-in player is from the first unfound statue.
 * Progress comes from the world time elapsed since LastSuccessfulInteraction. Initialize, Tick and
 * Interact all read or reset that timestamp. The owning object must call Initialize with the
 * cooldown length before Tick or Interact run. Both flags are mirrored into the parent's animated
 * state so the model can react.
 */
using System;
using System.Linq;
using Eco.Gameplay.Components;
using Eco.Gameplay.Interactions;
using Eco.Gameplay.Objects;
using Eco.Gameplay.Players;
using Eco.Gameplay.Systems.Chat;
using Eco.Mods.TechTree;
using Eco.Shared.Localization;
using Eco.Shared.Math;
using Eco.Shared.Serialization;
using Eco.Shared.Services;
using Eco.Shared.Utils;
using Eco.Simulation.Time;

namespace Eco.Gameplay.Components
{
    [Serialized]
    public class LocateEckoComponent : WorldObjectComponent
    {
        /// <summary>
        /// Persisted start of the current cooldown. Progress is always recomputed from it, so
        /// resetting it restarts charging.
        /// </summary>
        [Serialized]
        public double LastSuccessfulInteraction = WorldTime.Seconds;

        /// <summary>
        /// Not serialized, so it stays zero until Initialize sets it.
        /// </summary>
        private int secondsToBeReady;
        private int progressPercent;
        /// <summary>
        /// Counts ticks since a successful click so the clicked animation state can be cleared
        /// later.
        /// </summary>
        private int clickedTicks = 0;

        [Serialized]
        public bool IsReady { get; set; }
        [Serialized]
        public bool IsClicked { get; set; }

        public void Initialize(int secondsToBeReady, int progressPercent = 0)
        {
            base.Initialize();
            this.secondsToBeReady = secondsToBeReady;
            this.progressPercent = progressPercent;
            CalculateProgressPercent();
            this.IsReady = this.progressPercent == 100;
            Parent.SetAnimatedState("IsReady", IsReady);
            this.IsClicked = false;
            Parent.SetAnimatedState("IsClicked", IsClicked);
        }

        public InteractResult Interact()
        {
            // Uses the percent last computed by Tick or Initialize; it is not recomputed here.
            if (progressPercent < 100)
                return InteractResult.Failure(new LocString($"Not ready. Loading: {progressPercent}%"));

            // Only EckoStatueObject instances whose creator has no user count as unfound. The
            // exact type comparison excludes subclasses.
            var statues = WorldObjectManager.All.Where(worldObject => worldObject.GetType() == typeof(EckoStatueObject) && worldObject.Creator.User == null).ToList();
            if (statues.Count == 0)
                return InteractResult.Failure(new LocString($"Ecko Statue has already been found !"));
            var statue = statues.First();

            // The reported player is picked among all logged-in users rather than taken from
            // whoever clicked, because Interact receives no interaction context.
            var user = UserManager.Users.Where(user => user.LoggedIn).ToList().Random(1).FirstOrDefault();
            if (user == null)
                return InteractResult.Failure(new LocString($"Error ! No user connected. Strange no ?"));

            // Height is zeroed so only horizontal separation is measured.
            var userPos = new Vector3(user.Position.x, 0, user.Position.z);
            var statuePos = new Vector3(statue.Position.x, 0, statue.Position.z);
            var dist = Vector3.WrappedDistance(userPos, statuePos);

            // Each band is about 1.5 times the previous one. For example, a distance of 40 fails
            // the under-30 test and matches under 45, giving Hot. A distance of 500 or more keeps
            // this default.
            string message = "Freezing... (more than 500 blocks)";
            if (dist < 30) {
                message = "Super Hot !!! (less than 30 blocks)";
            } else if (dist < 45) {
                message = "Hot !! (between 30 and 45 blocks)";
            } else if (dist < 67) {
                message = "Warming Up ! (between 45 and 67 blocks)";
            } else if (dist < 100) {
                message = "On a Good Way (between 67 and 100 blocks)";
            } else if (dist < 150) {
                message = "Not Very Far (between 100 and 150 blocks)";
            } else if (dist < 225) {
                message = "Fresh (between 150 and 225 blocks)";
            } else if (dist < 337) {
                message = "Cold. (between 225 and 337 blocks)";
            } else if (dist < 500) {
                message = "Super Cold.. (between 337 and 500 blocks)";
            }

            ChatManager.ServerMessageToAll(new LocString(Text.Color(Color.LightBlue, $"Ecko Quest: {user.Name} is currently {message}")), false, DefaultChatTags.Game, ChatCategory.Info);
            LastSuccessfulInteraction = WorldTime.Seconds;
            // With the timestamp reset, the next Tick recomputes progress from zero elapsed time.
            progressPercent = 0;
            IsClicked = true;
            Parent.SetAnimatedState("IsClicked", IsClicked);
            return InteractResult.Success;
        }

        public override void Tick()
        {
            base.Tick();
            CalculateProgressPercent();
            this.IsReady = progressPercent == 100;
            Parent.SetAnimatedState("IsReady", IsReady);
            if (IsClicked) {
                clickedTicks++;
                // With ten as the threshold, the clicked state clears on the eleventh tick after
                // the click.
                if (clickedTicks > 10) {
                    clickedTicks = 0;
                    IsClicked = false;
                    Parent.SetAnimatedState("IsClicked", IsClicked);
                }
            }
        }

        private void CalculateProgressPercent()
        {
            var elapsedSeconds = WorldTime.Seconds - LastSuccessfulInteraction;
            // Elapsed time is scaled to a percent and capped at 100. With 3600 seconds to be ready
            // and 1800 elapsed, 1800 / 3600 * 100 gives 50. The int cast truncates, so 100 is
            // reached only once the full time has passed.
            progressPercent = (int)Math.Min((float)elapsedSeconds / secondsToBeReady * 100f, 100);
        }
    }
}
