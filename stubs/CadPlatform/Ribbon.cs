// Stand-in for the CAD platform's ribbon services: the palette set that holds the ribbon, the
// event raised when the platform creates it, and the command button that runs a macro.
using System;

namespace Autodesk.AutoCAD.Ribbon
{
    public static class RibbonServices
    {
        public static RibbonPaletteSet RibbonPaletteSet { get; private set; }

        public static event EventHandler RibbonPaletteSetCreated;

        /// <summary>The platform's part: builds the palette set around a ribbon and announces it.</summary>
        public static RibbonPaletteSet CreateRibbonPaletteSet(Autodesk.Windows.RibbonControl ribbonControl)
        {
            RibbonPaletteSet = new RibbonPaletteSet(ribbonControl);
            EventHandler created = RibbonPaletteSetCreated;
            if (created != null)
                created(null, EventArgs.Empty);
            return RibbonPaletteSet;
        }

        /// <summary>The platform's part: closes the palette set, so no ribbon exists.</summary>
        public static void CloseRibbonPaletteSet()
        {
            RibbonPaletteSet = null;
        }
    }

    public class RibbonPaletteSet
    {
        public RibbonPaletteSet(Autodesk.Windows.RibbonControl ribbonControl)
        {
            RibbonControl = ribbonControl;
        }

        public Autodesk.Windows.RibbonControl RibbonControl { get; private set; }
    }

    public class RibbonCommandButton : Autodesk.Windows.RibbonItem
    {
        /// <summary>The command macro the button runs when pressed.</summary>
        public string Macro { get; set; }
    }
}
