// Stands in for the Eco server: does its part for the Globe mod.
// Usage: dotnet run --project stubs/Eco -- NAME X Z [STATUE_X STATUE_Z]
using System;
using System.Linq;
using Eco.Gameplay.Components;
using Eco.Gameplay.Interactions;
using Eco.Gameplay.Objects;
using Eco.Gameplay.Players;
using Eco.Mods.TechTree;
using Eco.Shared.Math;
using Eco.Simulation.Time;

new GlobeRecipe();
foreach (var recipe in CraftingComponent.Recipes[typeof(SawmillObject)])
    Console.WriteLine($"Sawmill crafts {string.Join(", ", recipe.Products.AsEnumerable())} from {string.Join(", ", recipe.Ingredients.AsEnumerable())} in {recipe.CraftMinutes} min");

var user = new User { Name = args[0], Position = new Vector3(float.Parse(args[1]), 0, float.Parse(args[2])), LoggedIn = true };
UserManager.Users.Add(user);
if (args.Length >= 5)
    WorldObjectManager.Place<EckoStatueObject>(new Vector3(float.Parse(args[3]), 0, float.Parse(args[4])), null);
var globe = WorldObjectManager.Place<GlobeObject>(user.Position, user);

Console.WriteLine($"Right click: {globe.OnActRight(new InteractionContext())}");
// The Eco server advances its clock and ticks objects itself, while here time moves only by this
// hour before one manual tick.
WorldTime.Advance(3600);
WorldObjectManager.Tick();
Console.WriteLine($"Animated states: {string.Join(", ", globe.AnimatedStates.Select(state => $"{state.Key}={state.Value}"))}");
Console.WriteLine($"Right click: {globe.OnActRight(new InteractionContext())}");
Console.WriteLine($"Left click: {globe.OnActLeft(new InteractionContext())}");
