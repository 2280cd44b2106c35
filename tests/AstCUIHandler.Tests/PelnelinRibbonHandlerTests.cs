/*
 * Tests the R18 ribbon handler on the same ribbon and command queue: each test builds a ribbon
 * with RibbonHost, calls the handler, then checks the button or the queued expression. Unlike
 * AstRibbonHandler, it writes the tooltip into the button's existing RibbonToolTipBase object,
 * treats the PELNELIN_TAG1911 caption specially and drops a replacement made while no ribbon
 * exists.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;
using RenbeNix;
using Xunit;

namespace AstCUIHandler.Tests
{
    public class PelnelinRibbonHandlerTests
    {
        [Fact]
        public void ReplaceChangesCaptionTooltipContentAndMacro()
        {
            RibbonToolTipBase tip = new RibbonToolTipBase { Content = "Old" };
            RibbonCommandButton button = new RibbonCommandButton { Id = "ID_Bolt", Text = "Bolt", ToolTip = tip, Macro = "^C^C_BOLT" };
            RibbonHost.CreateRibbon(button);

            new PelnelinRibbonHandlerR18().ReplaceToolbarRibbon("ID_Bolt", "res.dll", "SMALL", "LARGE", "Bolts", "Creates bolts", "^C^C_ASTBOLT");

            Assert.Equal("Bolts", button.Text);
            Assert.Equal("Creates bolts", tip.Content);
            Assert.Equal("^C^C_ASTBOLT", button.Macro);
        }

        [Fact]
        public void TheTag1911CaptionKeepsThePartBeforeTheFirstDash()
        {
            // The caption keeps the text up to the first dash and appends the new one, so
            // "Joint-Old-Name" gives "Joint" + "-" + "Gusset". A caption with no dash, such as
            // "Joint", is kept whole, with the same result.
            RibbonCommandButton dashed = new RibbonCommandButton { Id = "PELNELIN_TAG1911", Text = "Joint-Old-Name" };
            RibbonHost.CreateRibbon(dashed);
            new PelnelinRibbonHandlerR18().ReplaceToolbarRibbon("PELNELIN_TAG1911", "", "", "", "Gusset", "", "");
            Assert.Equal("Joint-Gusset", dashed.Text);

            RibbonCommandButton plain = new RibbonCommandButton { Id = "PELNELIN_TAG1911", Text = "Joint" };
            RibbonHost.CreateRibbon(plain);
            new PelnelinRibbonHandlerR18().ReplaceToolbarRibbon("PELNELIN_TAG1911", "", "", "", "Gusset", "", "");
            Assert.Equal("Joint-Gusset", plain.Text);
        }

        [Fact]
        public void ReplaceBeforeTheRibbonExistsIsNotKeptForLater()
        {
            RibbonServices.CloseRibbonPaletteSet();
            // No ribbon is open, so this call has nothing to change, and the button created
            // afterwards keeps "Bolt".
            new PelnelinRibbonHandlerR18().ReplaceToolbarRibbon("ID_Bolt", "", "", "", "Bolts", "", "");
            RibbonCommandButton button = new RibbonCommandButton { Id = "ID_Bolt", Text = "Bolt" };
            RibbonHost.CreateRibbon(button);
            Assert.Equal("Bolt", button.Text);
        }

        [Fact]
        public void RefreshQueuesTheWorkspaceCommand()
        {
            Application.TakeQueuedExpressions();
            Application.SetSystemVariable("WSCURRENT", "Steel Detail");

            new PelnelinRibbonHandlerR18().RefreshCurrentWorkspace();

            Assert.Equal(new[] { "(Command \"WSCURRENT\"  \"Steel Detail\")" }, Application.TakeQueuedExpressions());
        }
    }
}
