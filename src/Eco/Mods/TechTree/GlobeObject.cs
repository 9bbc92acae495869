/*
 * Defines the placed Globe: a 2 by 3 by 2 block object whose right-click triggers the attached
 * LocateEckoComponent. Its rotation animation spins faster while that component is ready.
 * Initialize applies the item's housing value and starts a 3600-second cooldown. Each Tick
 * refreshes the rotation speed from the component's IsReady flag.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Eco.Gameplay.Blocks;
using Eco.Gameplay.Components;
using Eco.Gameplay.Components.Auth;
using Eco.Gameplay.DynamicValues;
using Eco.Gameplay.Items;
using Eco.Gameplay.Housing;
using Eco.Gameplay.Interactions;
using Eco.Gameplay.Skills;
using Eco.Gameplay.Players;
using Eco.Gameplay.Minimap;
using Eco.Gameplay.Modules;
using Eco.Gameplay.Objects;
using Eco.Gameplay.Property;
using Eco.Gameplay.Systems.Tooltip;
using Eco.Gameplay.Pipes.Gases;
using Eco.Gameplay.Pipes.LiquidComponents;
using Eco.Gameplay.Systems.TextLinks;
using Eco.Shared;
using Eco.Shared.Math;
using Eco.Shared.Localization;
using Eco.Shared.Serialization;
using Eco.Shared.Utils;
using Eco.Shared.View;
using Eco.Shared.Networking;
using Eco.Gameplay.Civics.Objects;

namespace Eco.Mods.TechTree
{
    /// <summary>
    /// These required components are the ones fetched with GetComponent in Initialize, OnActRight
    /// and UpdateRotationSpeed.
    /// </summary>
    [Serialized]
    [RequireComponent(typeof(PropertyAuthComponent))]
    [RequireComponent(typeof(HousingComponent))]
    [RequireComponent(typeof(SolidGroundComponent))]
    [RequireComponent(typeof(LocateEckoComponent))]
    public class GlobeObject : WorldObject, IRepresentsItem
    {
        public override LocString DisplayName { get { return Localizer.DoStr("Globe"); } }
        public virtual Type RepresentedItemType { get { return typeof(GlobeItem); } }

        static GlobeObject()
        {
            // Covers x 0 to 1, y 0 to 2 and z 0 to 1 relative to the origin, twelve blocks in all.
            AddOccupancy<GlobeObject>(new List<BlockOccupancy>(0)
            {
                new BlockOccupancy(new Vector3i(0, 0, 0)),
                new BlockOccupancy(new Vector3i(1, 0, 0)),
                new BlockOccupancy(new Vector3i(0, 0, 1)),
                new BlockOccupancy(new Vector3i(1, 0, 1)),
                new BlockOccupancy(new Vector3i(0, 1, 0)),
                new BlockOccupancy(new Vector3i(1, 1, 0)),
                new BlockOccupancy(new Vector3i(0, 1, 1)),
                new BlockOccupancy(new Vector3i(1, 1, 1)),
                new BlockOccupancy(new Vector3i(0, 2, 0)),
                new BlockOccupancy(new Vector3i(1, 2, 0)),
                new BlockOccupancy(new Vector3i(0, 2, 1)),
                new BlockOccupancy(new Vector3i(1, 2, 1)),
            });
        }

        /// <summary>
        /// Per-instance tick counter, not serialized, used to nudge the rotation speed every 300
        /// ticks.
        /// </summary>
        private int tickCount = 0;

        public override InteractResult OnActLeft(InteractionContext context)
        {
            return InteractResult.NoOp;
        }

        public override InteractResult OnActRight(InteractionContext context)
        {
            // Right clicks go straight to the component, whose result, including its failure
            // messages, is returned unchanged.
            return GetComponent<LocateEckoComponent>().Interact();
        }

        protected override void Initialize()
        {
            base.Initialize();
            GetComponent<HousingComponent>().Set(GlobeItem.HousingVal);
            // 3600 seconds must pass after the stored timestamp before the globe can be used.
            GetComponent<LocateEckoComponent>().Initialize(3600, 0);
            UpdateRotationSpeed();
        }

        public override void Tick()
        {
            base.Tick();
            tickCount++;
            UpdateRotationSpeed();
        }

        private void UpdateRotationSpeed()
        {
            // Speed is recomputed from scratch on each call: 10 while ready and 1 while charging.
            var speed = GetComponent<LocateEckoComponent>().IsReady ? 10f : 1f;
            // On every 300th tick the speed for that single update is raised by 0.01, for example
            // to 10.01 when ready, and the counter restarts at zero.
            if (tickCount >= 300)
            {
                tickCount = 0;
                speed += 0.01f;
            }
            SetAnimatedState("RotationSpeed", speed);
        }
    }
}
