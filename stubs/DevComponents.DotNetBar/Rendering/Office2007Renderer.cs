// Stand-in for DevComponents.DotNetBar: the global renderer and the one colour table the parts set
// (the progress bar chunk's gradient), read back by ProgressBarX when it paints.
namespace DevComponents.DotNetBar.Rendering
{
    public abstract class BaseRenderer { }

    public static class GlobalManager
    {
        public static BaseRenderer Renderer { get; set; } = new Office2007Renderer();
    }

    public class Office2007Renderer : BaseRenderer
    {
        public Office2007ColorTable ColorTable { get; } = new Office2007ColorTable();
    }

    public class Office2007ColorTable
    {
        public Office2007ProgressBarColorTable ProgressBarItem { get; } = new Office2007ProgressBarColorTable();
    }

    public class Office2007ProgressBarColorTable
    {
        public GradientColorTable Chunk { get; } = new GradientColorTable();
    }

    public class GradientColorTable
    {
        public BackgroundColorBlendCollection Colors { get; } = new BackgroundColorBlendCollection();
    }
}
