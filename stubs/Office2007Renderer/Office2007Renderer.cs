// Stand-in for the Office2007Renderer library: the tool strip renderer the programs set as
// ToolStripManager.Renderer, drawing as the plain Windows Forms professional renderer does.
namespace Office2007Renderer
{
    public class Office2007Renderer : System.Windows.Forms.ToolStripProfessionalRenderer
    {
    }
}
