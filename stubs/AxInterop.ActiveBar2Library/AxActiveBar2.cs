// Stand-in for the ActiveX toolbar control's wrapper (a renderer of another maker, absent here).
// A plain Control, since Mono cannot show an AxHost; it keeps tools and bands by name and raises ToolClick on request.
namespace AxActiveBar2Library
{
    using System.ComponentModel;
    using System.Windows.Forms;

    public delegate void IActiveBar2Events_ToolClickEventHandler(object sender, IActiveBar2Events_ToolClickEvent e);

    public class IActiveBar2Events_ToolClickEvent
    {
        public ActiveBar2Library.Tool tool;

        public IActiveBar2Events_ToolClickEvent(ActiveBar2Library.Tool tool)
        {
            this.tool = tool;
        }
    }

    public class AxActiveBar2 : Control, ISupportInitialize
    {
        readonly ActiveBar2Library.Tools tools = new ActiveBar2Library.Tools();
        readonly ActiveBar2Library.Bands bands = new ActiveBar2Library.Bands();

        public event IActiveBar2Events_ToolClickEventHandler ToolClick;

        public AxHost.State OcxState { get; set; }
        public ContainerControl ContainingControl { get; set; }
        public ActiveBar2Library.Tools Tools { get { return tools; } }
        public ActiveBar2Library.Bands Bands { get { return bands; } }

        public void RecalcLayout() { }
        public void BeginInit() { }
        public void EndInit() { }

        public void RaiseOnToolClick(ActiveBar2Library.Tool tool)
        {
            if (ToolClick != null) ToolClick(this, new IActiveBar2Events_ToolClickEvent(tool));
        }
    }
}
