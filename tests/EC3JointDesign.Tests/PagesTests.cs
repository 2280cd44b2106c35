/*
 * Builds a shear plate joint (an HEB300 column with an IPE300 beam, both copes set) and drives the
 * module's host pages through the automation interfaces. The RulePage objects carry window
 * handles, which Control.FromHandle turns back into WinForms controls so that grids and combo
 * boxes can be found and worked like a user would. Each test asks the module for a page, acts on
 * it or reads it, and frees it with FreeUserTorsorsPage or FreeUserPages.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using Xunit;

namespace EC3JointDesign.Tests
{
    /// <summary>The pages the host shows for a module: the simple torsor page, the detailed torsors and the settings.</summary>
    public class PagesTests
    {
        /// <summary>
        /// Unlike the check tests, the module gets the joint here before any page is asked for,
        /// since the pages are requested straight from the module.
        /// </summary>
        static JointModel Model(ShearPlateDesign module)
        {
            JointModel model = new JointModel("ShearPlate");
            model.Beam("HEB", "HEB300", "S355", new[] { -1500.0, 0, 0 }, new[] { 1500.0, 0, 0 });
            model.Beam("IPE", "IPE300", "S235", new[] { 0.0, 4000, 0 }, new[] { 0.0, 0, 0 });
            model.Param("TopCope", 2);
            model.Param("BottomCope", 2);
            module.Joint = model.Joint;
            return model;
        }

        /// <summary>
        /// Depth-first search in Controls order: a child of type T is returned at once, otherwise
        /// its own descendants are searched before its next sibling. It returns null when nothing
        /// in the tree matches.
        /// </summary>
        static T Find<T>(Control parent) where T : Control
        {
            foreach (Control child in parent.Controls)
            {
                T found = child as T ?? Find<T>(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        [Fact]
        public void EditingTheSimpleTorsorChangesTheCheck()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module);
            model.Load(module, "SimpleMaxTorsor", 0, 0, 40);
            RulePage page = new RulePageClass();
            module.GetUserTorsorsPage(page);
            // The handle the module put on the page is wrapped back into its managed control, so
            // that it can be placed in a test form.
            Control torsors = Control.FromHandle(new IntPtr(page.hWnd));
            using (Form form = new Form())
            {
                form.Controls.Add(torsors);
                form.Show();
                // The user types a shear of 400 kN into the first row.
                DataGridView grid = Find<DataGridView>(torsors);
                // The indexer takes the column first, then the row: the third column of the row
                // with index 1.
                grid.CurrentCell = grid[2, 1];
                grid.BeginEdit(true);
                grid.EditingControl.Text = "400";
                grid.EndEdit();
            }
            // The page is freed before the check is run. The report shows 100 kN, which matches
            // 400 / 4 and not 40 / 4, so the typed value has replaced the loaded 40 kN.
            module.FreeUserTorsorsPage();

            string report;
            model.Check(module, out report);
            Assert.Contains("Q = 100kN", report);
        }

        [Fact]
        public void SimpleTorsorPageStoresItsCaseWhenTheJointHoldsNoLoadingCases()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module);
            // Clearing the cases leaves the joint with none. The assert then shows that the page
            // itself created a case named SimpleMaxTorsor.
            model.Joint.SetJointNSAModuleLoadingCases(module, null);
            RulePage page = new RulePageClass();
            module.GetUserTorsorsPage(page);
            module.FreeUserTorsorsPage();
            Assert.Equal("SimpleMaxTorsor", model.Joint.GetJointNSAModuleLoadingCases(module)[0].Name);
        }

        [Fact]
        public void DetailedTorsorsPageListsTheLoadCases()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module);
            model.Load(module, "Beam 1 #@#@#Wind", 0, 10, 55);
            RulePageArrayClass pages = new RulePageArrayClass();
            module.GetUserPages(pages, new PropertySheetDataClass());
            Assert.Equal(88136, pages[0].title);
            // The first grid holds the cases of the first secondary beam.
            Control page = Control.FromHandle(new IntPtr(pages[0].hWnd));
            DataGridView grid = Find<DataGridView>(page.Controls["axTorsors"]);
            // Cells are compared as strings. The grid shows only the part of the case name after
            // the separator, and the third load value (55) shows in column 4.
            Assert.Contains(grid.Rows.Cast<DataGridViewRow>(), r => "Wind".Equals(r.Cells[1].Value) && "55".Equals(r.Cells[4].Value));
            module.FreeUserPages();
        }

        [Fact]
        public void SettingsPageStoresTheChoices()
        {
            ShearPlateDesign module = new ShearPlateDesign();
            JointModel model = Model(module);
            RulePageArrayClass pages = new RulePageArrayClass();
            PropertySheetData sheet = new PropertySheetDataClass();
            module.GetUserSettingsPages(pages, sheet);
            Assert.Equal(88140, pages[0].title);
            ComboBox[] combos = Control.FromHandle(new IntPtr(pages[0].hWnd)).Controls.OfType<ComboBox>().ToArray();
            // Selecting in a combo writes the choice to the joint at once: the value goes from 0
            // to 1 without the page being freed.
            Assert.Equal(0, (int)model.Joint.GetJointNSAModuleSpecificData(module, "BoltThreadCondition"));
            combos[0].SelectedIndex = 1;
            combos[1].SelectedIndex = 1;
            Assert.Equal(1, (int)model.Joint.GetJointNSAModuleSpecificData(module, "BoltThreadCondition"));
            // With the second combo at index 1, the report name ends in .html.
            Assert.EndsWith(".html", module.GetLastReportFilename(false));
            module.FreeUserPages();
        }
    }
}
