// Stand-in for DevComponents DotNetBar, a commercial control library that no registry serves.
// Each type that TorviTec names is built on the matching Windows Forms control, with only the
// members the program calls; the types it only declares stay empty.
using System;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    public class ButtonX : Button { }

    /// <summary>
    /// A button of a bar or an explorer bar group; it can show a checked state.
    /// </summary>
    public class ButtonItem : Button
    {
        public bool Checked { get; set; }
    }

    public class CheckBoxItem : CheckBox { }
    public class TextBoxItem : TextBox { }
    public class LabelX : Label { }

    /// <summary>
    /// A bar: a row of items.
    /// </summary>
    public class Bar : FlowLayoutPanel { }

    /// <summary>
    /// An explorer bar: its groups stacked top to bottom.
    /// </summary>
    public class ExplorerBar : FlowLayoutPanel
    {
        public ExplorerBar()
        {
            FlowDirection = FlowDirection.TopDown;
            WrapContents = false;
            AutoScroll = true;
        }
    }

    /// <summary>
    /// A group of an explorer bar: a box with a caption.
    /// </summary>
    public class ExplorerBarGroupItem : GroupBox { }

    public class ClickEventArgs : EventArgs { }

    public class TabControl { }
    public class TabControlPanel { }
    public class TabItem { }
    public class DotNetBarManager { }
    public class DockSite { }
    public class StyleManager { }
    public class PanelEx { }
    public class LabelItem { }
}

namespace DevComponents.DotNetBar.Controls
{
    /// <summary>
    /// A panel with a caption.
    /// </summary>
    public class GroupPanel : GroupBox { }
}

namespace DevComponents.DotNetBar.Layout
{
    public class LayoutSpacerItem { }
}

namespace DevComponents.Editors
{
    public class ComboItem { }
}
