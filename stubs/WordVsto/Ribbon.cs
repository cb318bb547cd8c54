// Stand-in for Microsoft.Office.Tools.Ribbon (the VSTO runtime's ribbon designer types): the ribbon, its factory, tabs,
// groups, drop-downs, buttons and separators, with their events. The host (Office, here whoever shows the ribbon) raises
// Load once (RaiseLoad), a user's pick of a drop-down item (PerformSelect) and a button click (PerformClick); setting
// SelectedItemIndex from code raises nothing, as in Office.
using System.Collections.Generic;
using System.ComponentModel;

namespace Microsoft.Office.Tools.Ribbon
{
    public delegate void RibbonUIEventHandler(object sender, RibbonUIEventArgs e);
    public delegate void RibbonControlEventHandler(object sender, RibbonControlEventArgs e);

    public class RibbonUIEventArgs : System.EventArgs
    {
        public RibbonUIEventArgs(RibbonBase ribbon) { Ribbon = ribbon; }
        public RibbonBase Ribbon { get; }
    }

    public class RibbonControlEventArgs : System.EventArgs
    {
        public RibbonControlEventArgs(RibbonControl control) { Control = control; }
        public RibbonControl Control { get; }
    }

    public enum RibbonControlIdType { Custom = 0, Office = 1 }

    public class RibbonControlId
    {
        public RibbonControlIdType ControlIdType { get; set; }
        public string OfficeId { get; set; } = "";
    }

    /// <summary>Makes the ribbon's parts.</summary>
    public class RibbonFactory
    {
        public RibbonTab CreateRibbonTab() => new RibbonTab();
        public RibbonGroup CreateRibbonGroup() => new RibbonGroup();
        public RibbonDropDown CreateRibbonDropDown() => new RibbonDropDown();
        public RibbonDropDownItem CreateRibbonDropDownItem() => new RibbonDropDownItem();
        public RibbonButton CreateRibbonButton() => new RibbonButton();
        public RibbonSeparator CreateRibbonSeparator() => new RibbonSeparator();
    }

    /// <summary>A ribbon: its tabs and the Load event the host raises when it first shows the ribbon.</summary>
    public class RibbonBase : Component
    {
        private bool _loaded;

        public RibbonBase(RibbonFactory factory) { Factory = factory; }

        public RibbonFactory Factory { get; }
        public List<RibbonTab> Tabs { get; } = new List<RibbonTab>();
        public string Name { get; set; } = "";
        public string RibbonType { get; set; } = "";

        public event RibbonUIEventHandler Load;

        /// <summary>The host's first showing of the ribbon: raises Load once.</summary>
        public void RaiseLoad()
        {
            if (_loaded) return;
            _loaded = true;
            Load?.Invoke(this, new RibbonUIEventArgs(this));
        }
    }

    public abstract class RibbonComponent
    {
        public string Name { get; set; } = "";
        public object Tag { get; set; }
    }

    public abstract class RibbonControl : RibbonComponent
    {
        public string Label { get; set; } = "";
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public string SuperTip { get; set; } = "";
    }

    public class RibbonTab : RibbonComponent
    {
        public RibbonControlId ControlId { get; } = new RibbonControlId();
        public List<RibbonGroup> Groups { get; } = new List<RibbonGroup>();
        public string Label { get; set; } = "";
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
    }

    public class RibbonGroup : RibbonComponent
    {
        public List<RibbonControl> Items { get; } = new List<RibbonControl>();
        public string Label { get; set; } = "";
        public void SuspendLayout() { }
        public void ResumeLayout(bool performLayout) { }
        public void PerformLayout() { }
    }

    public class RibbonDropDownItem : RibbonComponent
    {
        public string Label { get; set; } = "";
    }

    /// <summary>A drop-down list: its items, the selected one, and SelectionChanged when a user picks one.</summary>
    public class RibbonDropDown : RibbonControl
    {
        private int _selectedIndex;

        public List<RibbonDropDownItem> Items { get; } = new List<RibbonDropDownItem>();

        public int SelectedItemIndex
        {
            get => Items.Count == 0 ? 0 : System.Math.Min(_selectedIndex, Items.Count - 1);
            set => _selectedIndex = value;
        }

        public RibbonDropDownItem SelectedItem
        {
            get => Items.Count == 0 ? null : Items[SelectedItemIndex];
            set => _selectedIndex = System.Math.Max(0, Items.IndexOf(value));
        }

        public event RibbonControlEventHandler SelectionChanged;

        /// <summary>A user's pick of the item at index (only an enabled drop-down can be picked from).</summary>
        public void PerformSelect(int index)
        {
            if (!Enabled) throw new System.InvalidOperationException(Name + " is disabled");
            if (index < 0 || index >= Items.Count) throw new System.ArgumentOutOfRangeException(nameof(index));
            _selectedIndex = index;
            SelectionChanged?.Invoke(this, new RibbonControlEventArgs(this));
        }
    }

    public class RibbonButton : RibbonControl
    {
        public Core.RibbonControlSize ControlSize { get; set; }
        public System.Drawing.Image Image { get; set; }
        public bool ShowImage { get; set; }

        public event RibbonControlEventHandler Click;

        /// <summary>A user's click (only an enabled button can be clicked).</summary>
        public void PerformClick()
        {
            if (!Enabled) throw new System.InvalidOperationException(Name + " is disabled");
            Click?.Invoke(this, new RibbonControlEventArgs(this));
        }
    }

    public class RibbonSeparator : RibbonControl { }
}
