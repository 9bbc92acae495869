// Stands in for the Eco server: its shared types (text, math, attributes, chat tags, world time),
// only the members that the mod in src/Eco and the example use.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Eco.Shared.Localization
{
    public readonly record struct LocString(string Text)
    {
        public override string ToString() => Text;
    }

    public static class Localizer
    {
        public static LocString DoStr(string text) => new LocString(text);
    }
}

namespace Eco.Shared.Math
{
    public record struct Vector3i(int x, int y, int z);

    public record struct Vector3(float x, float y, float z)
    {
        /// <summary>The world's size in blocks along x and z, where it wraps around.</summary>
        public static int WorldSize { get; set; } = 1000;

        /// <summary>The shortest distance between two points on a world that wraps around in x and z.</summary>
        public static float WrappedDistance(Vector3 a, Vector3 b)
        {
            float Wrapped(float d) { d = System.Math.Abs(d) % WorldSize; return System.Math.Min(d, WorldSize - d); }
            float dx = Wrapped(a.x - b.x), dy = a.y - b.y, dz = Wrapped(a.z - b.z);
            return MathF.Sqrt(dx * dx + dy * dy + dz * dz);
        }
    }
}

namespace Eco.Shared.Serialization
{
    public class SerializedAttribute : Attribute { }
}

namespace Eco.Shared.Services
{
    public enum DefaultChatTags { Game }
    public enum ChatCategory { Info }
}

namespace Eco.Shared.Utils
{
    public record struct Color(string Hex)
    {
        public static Color LightBlue => new Color("#ADD8E6");
    }

    public static class Text
    {
        public static string Color(Color color, string text) => $"<color={color.Hex}>{text}</color>";
    }

    public static class EnumerableExtensions
    {
        /// <summary>Up to count elements, picked at random.</summary>
        public static IEnumerable<T> Random<T>(this IEnumerable<T> source, int count) =>
            source.OrderBy(_ => System.Random.Shared.Next()).Take(count);
    }
}

namespace Eco.Simulation.Time
{
    public static class WorldTime
    {
        public static double Seconds { get; private set; }

        public static void Advance(double seconds) => Seconds += seconds;
    }
}

namespace Eco.Shared.Items { }
namespace Eco.Shared.Networking { }
namespace Eco.Shared.View { }
