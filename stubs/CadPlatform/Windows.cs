// Stand-in for the CAD platform's ribbon control library: the ribbon with its tabs, panels and
// items. Images are kept as the objects the caller hands in; nothing is drawn.
using System.Collections.Generic;

namespace Autodesk.Windows
{
    public class RibbonControl
    {
        public RibbonControl()
        {
            Tabs = new List<RibbonTab>();
        }

        public List<RibbonTab> Tabs { get; private set; }

        /// <summary>
        /// The first item with this id, searched tab by tab and panel by panel, with the panel and
        /// tab that hold it; null when no item has the id. Every tab is searched whatever the flag.
        /// </summary>
        public RibbonItem FindItem(string id, bool searchAllTabs, out RibbonPanel panel, out RibbonTab tab)
        {
            foreach (RibbonTab eachTab in Tabs)
                foreach (RibbonPanel eachPanel in eachTab.Panels)
                    foreach (RibbonItem item in eachPanel.Items)
                        if (item.Id == id)
                        {
                            panel = eachPanel;
                            tab = eachTab;
                            return item;
                        }
            panel = null;
            tab = null;
            return null;
        }

        /// <summary>Nothing is drawn here, so there is no layout to redo.</summary>
        public void UpdateLayout()
        {
        }
    }

    public class RibbonTab
    {
        public RibbonTab()
        {
            Panels = new List<RibbonPanel>();
        }

        public List<RibbonPanel> Panels { get; private set; }
    }

    public class RibbonPanel
    {
        public RibbonPanel()
        {
            Items = new List<RibbonItem>();
        }

        public List<RibbonItem> Items { get; private set; }
    }

    public class RibbonItem
    {
        public string Id { get; set; }

        public string Text { get; set; }

        /// <summary>A plain string or a RibbonToolTipBase.</summary>
        public object ToolTip { get; set; }

        public object Image { get; set; }

        public object LargeImage { get; set; }
    }

    public class RibbonToolTipBase
    {
        public object Content { get; set; }
    }
}
