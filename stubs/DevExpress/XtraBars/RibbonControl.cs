// Stands in for DevExpress.XtraBars.Ribbon.RibbonControl, RibbonPage, RibbonPageGroup and
// RibbonStatusBar: a Windows Forms TabControl docked on top, one tab per page holding a ToolStrip
// with each group's caption and items, and a StatusStrip for the status bar's items.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraBars.Ribbon
{
    public class RibbonControl : TabControl, ISupportInitialize
    {
        public RibbonControl()
        {
            Dock = DockStyle.Top;
        }

        public BarItem ExpandCollapseItem { get; } = new BarButtonItem();
        public BarItem SearchEditItem { get; } = new BarButtonItem();
        public List<BarItem> Items { get; } = new List<BarItem>();
        public List<RibbonPage> Pages { get; } = new List<RibbonPage>();
        public int MaxItemId { get; set; }
        public RibbonStatusBar StatusBar { get; set; }

        void ISupportInitialize.BeginInit()
        {
        }

        // The pages and the status bar are filled once the designer has set them up.
        void ISupportInitialize.EndInit()
        {
            foreach (RibbonPage page in Pages)
            {
                var strip = new ToolStrip { Dock = DockStyle.Fill, GripStyle = ToolStripGripStyle.Hidden };
                foreach (RibbonPageGroup group in page.Groups)
                {
                    if (strip.Items.Count > 0) strip.Items.Add(new ToolStripSeparator());
                    strip.Items.Add(new ToolStripLabel(group.Text) { Enabled = false });
                    foreach (BarItem item in group.ItemLinks) strip.Items.Add(item.StripItem);
                }
                page.Controls.Add(strip);
                TabPages.Add(page);
                Height = Font.Height + strip.PreferredSize.Height + 16;
            }
            if (StatusBar != null)
                foreach (BarItem item in StatusBar.ItemLinks) StatusBar.Items.Add(item.StripItem);
        }
    }

    public class RibbonPage : TabPage
    {
        public List<RibbonPageGroup> Groups { get; } = new List<RibbonPageGroup>();
    }

    public class RibbonPageGroup : Component
    {
        public string Name { get; set; }
        public string Text { get; set; }
        public List<BarItem> ItemLinks { get; } = new List<BarItem>();
    }

    public class RibbonStatusBar : StatusStrip
    {
        public List<BarItem> ItemLinks { get; } = new List<BarItem>();
        public RibbonControl Ribbon { get; set; }
    }
}
