// Stands in for the Eco server: its own skills, talents, items and objects that the mod names, as plain types.
using Eco.Gameplay.Items;
using Eco.Gameplay.Objects;

namespace Eco.Mods.TechTree
{
    public class LumberSkill { }
    public class LumberFocusedSpeedTalent { }
    public class LumberParallelSpeedTalent { }
    public class LumberItem : Item { }
    public class BoardItem : Item { }
    public class PaperItem : Item { }
    public class GoldIngotItem : Item { }
    public class SawmillObject : WorldObject { }
    public class EckoStatueObject : WorldObject { }
}
