/*
 * Checks two handlers. Unloading partial menus edits the main menu file named by MENUNAME, and its
 * PartialCuiFile list is read back after the call. Ribbon replacement and workspace refresh act on
 * a ribbon built through RibbonHost and on the application's queued expressions. WriteMainMenu
 * must run before an unload, since it writes the menu and sets MENUNAME.
 */
using System.IO;
using System.Xml;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Ribbon;
using Xunit;

namespace AstCUIHandler.Tests
{
    public class CUIHandlerTests
    {
        private static string WriteMainMenu(string extension, params string[] partialFiles)
        {
            // A fresh random folder on each call keeps tests from sharing a menu. MENUNAME gets
            // the path without its extension, so the handler has to find main.cui or main.cuix
            // itself.
            string menu = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "main");
            Directory.CreateDirectory(Path.GetDirectoryName(menu));
            string xml = "<CustomizationSection>";
            foreach (string file in partialFiles)
                xml += "<PartialCuiFile>" + file + "</PartialCuiFile>";
            File.WriteAllText(menu + extension, xml + "</CustomizationSection>");
            Application.SetSystemVariable("MENUNAME", menu);
            return menu + extension;
        }

        private static string[] PartialFilesIn(string mainMenu)
        {
            XmlDocument document = new XmlDocument();
            document.Load(mainMenu);
            XmlNodeList nodes = document.SelectNodes("//PartialCuiFile");
            string[] files = new string[nodes.Count];
            for (int i = 0; i < files.Length; i++)
                files[i] = nodes[i].InnerText;
            return files;
        }

        [Fact]
        public void UnloadRemovesThePartialMenusWhoseFileNameStartsWithThePrefixAndSaves()
        {
            // The prefix is matched against the file name without regard to case, so ASTTOOLS.cui
            // goes, while Other.cuix stays although its folder starts with Ast.
            string mainMenu = WriteMainMenu(".cui", @"C:\Menus\AstSteel.cuix", @"C:\Menus\ASTTOOLS.cui", @"C:\AstMenus\Other.cuix");

            new AstCUIHandler().UnloadPartialCUIsStartingWith("Ast");

            Assert.Equal(new[] { @"C:\AstMenus\Other.cuix" }, PartialFilesIn(mainMenu));
        }

        [Fact]
        public void UnloadFallsBackToTheCuixFileAndIsSilentWhenNoneOpens()
        {
            string mainMenu = WriteMainMenu(".cuix", @"C:\Menus\AstSteel.cuix", @"C:\Menus\Other.cuix");
            new AstCUIHandler().UnloadPartialCUIsStartingWith("ast");
            Assert.Equal(new[] { @"C:\Menus\Other.cuix" }, PartialFilesIn(mainMenu));

            // With the menu file gone, the second call only has to return without throwing.
            File.Delete(mainMenu);
            new AstCUIHandler().UnloadPartialCUIsStartingWith("ast");
        }

        [Fact]
        public void ReplaceChangesCaptionTooltipAndMacroOfACommandButtonOnly()
        {
            RibbonCommandButton button = new RibbonCommandButton { Id = "ID_Beam", Text = "Beam", ToolTip = "Old", Macro = "^C^C_BEAM" };
            Autodesk.Windows.RibbonItem plain = new Autodesk.Windows.RibbonItem { Id = "ID_Label", Text = "Label" };
            RibbonHost.CreateRibbon(button, plain);
            AstRibbonHandler handler = new AstRibbonHandler();

            // Image names are passed, yet the button's Image must stay null, so only caption,
            // tooltip and macro are taken over.
            handler.ReplaceToolbarRibbon("ID_Beam", "res.dll", "SMALL", "LARGE", "Steel beam", "Creates a beam", "^C^C_ASTBEAM");
            // Empty strings and a null tooltip leave the values from the first call in place, as
            // the asserts below show.
            handler.ReplaceToolbarRibbon("ID_Beam", "", "", "", "", null, "");
            // ID_Label is a plain RibbonItem, not a command button, so it must stay unchanged.
            handler.ReplaceToolbarRibbon("ID_Label", "", "", "", "Changed", "", "");

            Assert.Equal("Steel beam", button.Text);
            Assert.Equal("Creates a beam", button.ToolTip);
            Assert.Equal("^C^C_ASTBEAM", button.Macro);
            Assert.Null(button.Image);
            Assert.Equal("Label", plain.Text);
        }

        [Fact]
        public void ReplaceBeforeTheRibbonExistsIsAppliedWhenItIsCreated()
        {
            // With no ribbon open, the handler has to keep the replacement and apply it when
            // CreateRibbon registers the new ribbon.
            RibbonServices.CloseRibbonPaletteSet();
            AstRibbonHandler handler = new AstRibbonHandler();
            handler.ReplaceToolbarRibbon("ID_Plate", "", "", "", "Steel plate", "Creates a plate", "^C^C_ASTPLATE");

            RibbonCommandButton button = new RibbonCommandButton { Id = "ID_Plate", Text = "Plate" };
            RibbonHost.CreateRibbon(button);

            Assert.Equal("Steel plate", button.Text);
            Assert.Equal("Creates a plate", button.ToolTip);
            Assert.Equal("^C^C_ASTPLATE", button.Macro);
        }

        [Fact]
        public void RefreshQueuesTheWorkspaceCommandWithTheNameEscaped()
        {
            // Drains expressions left by earlier tests, so the assertion sees only this refresh.
            Application.TakeQueuedExpressions();
            Application.SetSystemVariable("WSCURRENT", @"Steel ""3D"" \ Detail");

            new AstRibbonHandler().RefreshCurrentWorkspace();

            // Quotes in the name become \" and the backslash becomes \\, which keeps the whole
            // name one AutoLISP string.
            Assert.Equal(new[] { @"(Command ""WSCURRENT""  ""Steel \""3D\"" \\ Detail"")" }, Application.TakeQueuedExpressions());
        }
    }
}
