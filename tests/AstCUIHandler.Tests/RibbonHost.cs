using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;
using Xunit;

// The ribbon and the command queue belong to the one platform of the process.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AstCUIHandler.Tests
{
    /// <summary>The platform's part: a ribbon with one tab, one panel and the given items.</summary>
    internal static class RibbonHost
    {
        internal static RibbonControl CreateRibbon(params RibbonItem[] items)
        {
            RibbonPanel panel = new RibbonPanel();
            panel.Items.AddRange(items);
            RibbonTab tab = new RibbonTab();
            tab.Panels.Add(panel);
            RibbonControl ribbon = new RibbonControl();
            ribbon.Tabs.Add(tab);
            RibbonServices.CreateRibbonPaletteSet(ribbon);
            return ribbon;
        }
    }
}
