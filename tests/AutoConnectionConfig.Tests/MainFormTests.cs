/*
 * Drives the configuration window end to end against per-test copies of the SQLite databases and
 * the model file. The constructor builds the copy, points DataSources at it, registers its
 * Project.sqlite as the project database and creates an empty drawing whose .mdb sibling does not
 * exist. Each test opens the form through Open, steers it by selecting tree nodes, clicking
 * buttons and answering modal dialogs that WhenDialog handles from a timer, then reads the
 * databases back through ODBC with Scalar. DataSources.DatabaseDirectory is static and every test
 * rewrites it, so test parallelization is turned off to keep one test from switching another's
 * databases.
 */
using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using AstSTEELAUTOMATIONLib;
using AutoConnectionConfig;
using DotNetRoots;
using DSCROOTSCOMLib;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace AutoConnectionConfig.Tests
{
    /// <summary>
    /// Each test runs the window on its own copy of the built databases, with a drawing whose project
    /// database does not exist yet (the host has another project registered).
    /// </summary>
    public class MainFormTests : IDisposable
    {
        /// <summary>
        /// Read once during type initialization, before any constructor redirects DatabaseDirectory
        /// to a temporary copy; reading it later would return the previous test's copy instead of
        /// the built databases.
        /// </summary>
        static readonly string s_builtDatabases = DataSources.DatabaseDirectory;
        /// <summary>
        /// xUnit creates a new instance for each test, so each test gets its own random directory
        /// under the temporary path.
        /// </summary>
        readonly string m_dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        readonly string m_dwg;
        /// <summary>
        /// Records the host requests the form raises as strings in Requests, which the Use and
        /// default-settings tests compare exactly.
        /// </summary>
        readonly AstDotNetExchangeUtilitiesClass m_kernel = new AstDotNetExchangeUtilitiesClass();
        /// <summary>
        /// Null until Open runs; the key-allocation test never opens a form, which is why Dispose
        /// checks for null.
        /// </summary>
        MainForm m_form;

        public MainFormTests()
        {
            string db = Path.Combine(m_dir, "db");
            // File.Copy does not create folders, so Kernel\Data must exist before model.mdb is
            // copied into it.
            Directory.CreateDirectory(Path.Combine(db, "Kernel", "Data"));
            // Only the top-level *.sqlite files are copied; model.mdb is the one file taken from a
            // subfolder.
            foreach (string file in Directory.GetFiles(s_builtDatabases, "*.sqlite"))
                File.Copy(file, Path.Combine(db, Path.GetFileName(file)));
            File.Copy(Path.Combine(s_builtDatabases, "Kernel", "Data", "model.mdb"), Path.Combine(db, "Kernel", "Data", "model.mdb"));
            // Redirected before the registrations below and before any form opens, so the test's
            // writes land in the copy.
            DataSources.DatabaseDirectory = db;
            AstRegistry.registerInstallation();
            // The registered project is Project.sqlite, not the drawing's own database; copying to
            // the project therefore has to create house.mdb beside the drawing.
            DataSources.registerDBFile(eDSN.kPROJECT, Path.Combine(db, "Project.sqlite"));
            m_dwg = Path.Combine(m_dir, "house.dwg");
            // An existing but empty drawing file: only its path matters, and the .mdb derived from
            // it starts out absent.
            File.WriteAllText(m_dwg, "");
        }

        /// <summary>
        /// Called by xUnit after each test; disposing the form closes its window.
        /// </summary>
        public void Dispose()
        {
            if (m_form != null)
                m_form.Dispose();
        }

        MainForm Open()
        {
            // The kernel and drawing path are assigned before Show, so they are already set when
            // the window loads.
            m_form = new MainForm();
            m_form.KernelEvents = m_kernel;
            m_form.DwgFullPathName = m_dwg;
            m_form.Show();
            // Lets the queued load messages run so the tree is filled before the test looks for
            // nodes.
            Application.DoEvents();
            return m_form;
        }

        /// <summary>
        /// Controls.Find searches every nested child. A control of any other type is taken at its
        /// first match even when hidden, but a DataGridView must be visible, so the grid of the
        /// editor on show wins over hidden grids with the same name. First throws if nothing
        /// matches, and the cast throws on a control of another type.
        /// </summary>
        T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true).First(c => c.Visible || !(c is DataGridView));
        }

        ToolStripButton Strip(string name)
        {
            // Only the form's top-level toolStrip1 is used here; a category editor's own
            // toolStrip1 is reached through grid.Parent instead.
            return (ToolStripButton)((ToolStrip)m_form.Controls["toolStrip1"]).Items[name];
        }

        /// <summary>
        /// The path starts below the root node, so ("User data", "My building", "Purlin trimmers")
        /// walks root, then User data, then the profile, then the category. Each step matches the
        /// exact node text and throws if it is missing. Setting SelectedNode raises the tree's
        /// selection events, and DoEvents lets the work they queue finish. An empty path selects
        /// nothing and returns null.
        /// </summary>
        TreeNode Select(params string[] path)
        {
            TreeView tree = Find<TreeView>(m_form, "treeView1");
            TreeNodeCollection nodes = tree.Nodes[0].Nodes;
            TreeNode node = null;
            foreach (string text in path)
            {
                node = nodes.Cast<TreeNode>().First(n => n.Text == text);
                nodes = node.Nodes;
            }
            tree.SelectedNode = node;
            Application.DoEvents();
            return node;
        }

        /// <summary>Handles the next modal dialog of the type when it shows.</summary>
        static void WhenDialog(string typeName, Action<Form> handle)
        {
            // A Windows Forms timer ticks on the UI thread; it keeps ticking while a modal
            // dialog's own message loop runs, which is how a test can answer a dialog whose
            // opening click has not yet returned.
            Timer timer = new Timer();
            timer.Interval = 200;
            timer.Tick += (s, e) =>
            {
                // Matches on the end of the full type name and only on visible forms;
                // LastOrDefault takes the most recently opened match. With no match the tick
                // returns and the timer fires again 200 ms later.
                Form dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.GetType().FullName.EndsWith(typeName) && f.Visible);
                if (dialog == null)
                    return;
                // Disposed before handle runs, so the timer cannot fire a second time on the same
                // dialog while the handler clicks it.
                timer.Dispose();
                handle(dialog);
            };
            timer.Start();
        }

        static object Scalar(string connectionString, string sql)
        {
            // A fresh connection per call, closed by using before the test or the form touches the
            // file again.
            using (OdbcConnection connection = new OdbcConnection(connectionString))
            {
                connection.Open();
                // Also used for statements that return no rows (CREATE TRIGGER, UPDATE, DROP
                // TRIGGER); for those the result is null and is ignored.
                return new OdbcCommand(sql, connection).ExecuteScalar();
            }
        }

        static object Scalar(eDSN dsn, string sql)
        {
            // The connection string is looked up on each call from the DSN registered for this
            // test's copy.
            return Scalar(DataSources.getDBConnectionString(dsn), sql);
        }

        void Apply()
        {
            Find<Button>(m_form, "btnApply").PerformClick();
        }

        /// <summary>
        /// The category editor's grid of "Purlin trimmers" in a user copy of "Cold-rolled building".
        /// </summary>
        DataGridView TrimmerGridOfAUserCopy()
        {
            // Copy, then Apply so the copy is written to the user database before its category is
            // selected and its grid is edited.
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            Apply();
            Select("User data", "My building", "Purlin trimmers");
            return Find<DataGridView>(m_form, "dataGridView1");
        }

        void CopyToUser(string name, params string[] path)
        {
            // Selects the source node first, because the copy button acts on the current
            // selection.
            Select(path);
            // Armed before the click: PerformClick does not return until the modal Copy dialog
            // closes. radioButton1 targets the user database, whereas radioButton2 targets the
            // project (see the project-copy test).
            WhenDialog("Copy", d =>
            {
                d.Controls.Find("txtName", true)[0].Text = name;
                ((RadioButton)d.Controls.Find("radioButton1", true)[0]).Checked = true;
                ((Button)d.Controls.Find("btnOk", true)[0]).PerformClick();
            });
            Strip("copyStripButton").PerformClick();
        }

        static void SetSetting(string name, object value)
        {
            // The settings class is looked up by name in the form's assembly and its Default
            // instance is set through reflection.
            Type settings = typeof(MainForm).Assembly.GetType("AutoConnectionConfig.AppSettings");
            settings.GetProperty(name).SetValue(settings.GetProperty("Default").GetValue(null), value);
        }

        [Fact]
        public void LoadShowsTheThreeDatabasesAndCreatesTheTablesTheUserDatabaseLacks()
        {
            Open();
            TreeNode program = Select("Program data");
            // Program data holds two profiles, and the first, Cold-rolled building, has two
            // categories.
            Assert.Equal(new[] { "Cold-rolled building", "Mezzanine floor" }, program.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal(new[] { "Purlin trimmers", "Roof apex" }, program.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Empty(Select("User data").Nodes);
            Assert.Empty(Select("Project data").Nodes);
            // These counts can only succeed if the tables exist, so a zero shows that loading
            // created them empty in the user database.
            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionProfiles")));
            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionParamSetItems_TrimmerConnection")));
        }

        [Fact]
        public void CopyOfAProfileToTheUserDatabaseWritesItAndAllItsRowsOnApply()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            // Use is disabled while the copy is still pending, before Apply.
            Assert.False(Find<Button>(m_form, "btnUse").Enabled);
            Apply();

            int profile = Convert.ToInt32(Scalar(eDSN.kAddinDatabase, "SELECT [Key] FROM AutoConnectionProfiles WHERE RunName = 'My building'"));
            // User keys start at 100000, the start that the key-allocation test checks directly.
            Assert.True(profile >= 100000);
            Assert.Equal(2L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionCategories WHERE Profile = " + profile)));
            // The user database held no configurations before, so all three are the copied ones:
            // two from Purlin trimmers and one from Roof apex.
            Assert.Equal(3L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionConfig")));
            object trimmer = Scalar(eDSN.kAddinDatabase, "SELECT [Key] FROM AutoConnectionConfig WHERE RuleInternalName = 'TrimmerConnection'");
            Assert.Equal(3L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionParamSetItems_TrimmerConnection WHERE ConfigKey = " + trimmer)));
            // The copied trimmer row is owned by the user, with OwnerText "USR".
            Assert.Equal("USR", Scalar(eDSN.kAddinDatabase, "SELECT OwnerText FROM AutoConnectionConfig WHERE [Key] = " + trimmer));
            // The source rules database still has its two profiles; copying leaves it unchanged.
            Assert.Equal(2L, Convert.ToInt64(Scalar(eDSN.kRulesDatabase, "SELECT COUNT(*) FROM AutoConnectionProfiles")));
        }

        [Fact]
        public void ApplyOrOkThatCannotWriteKeepTheChangesPendingAndTheWindowOpen()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            // The user database refuses new profiles, as a locked or full file would.
            Scalar(eDSN.kAddinDatabase, "CREATE TRIGGER Refuse BEFORE INSERT ON AutoConnectionProfiles BEGIN SELECT RAISE(ABORT, 'refused'); END");
            // The failed write must leave Apply enabled and Use disabled, so the copy is still
            // pending and can be retried.
            Apply();
            Assert.True(Find<Button>(m_form, "btnApply").Enabled);
            Assert.False(Find<Button>(m_form, "btnUse").Enabled);
            // OK runs into the same refused insert and must not close the window.
            Find<Button>(m_form, "btnOK").PerformClick();
            Assert.True(m_form.Visible);

            // With the trigger gone, the same pending copy is written, and Apply turns disabled
            // because nothing is left to write.
            Scalar(eDSN.kAddinDatabase, "DROP TRIGGER Refuse");
            Apply();
            Assert.False(Find<Button>(m_form, "btnApply").Enabled);
            Assert.Equal("My building", Scalar(eDSN.kAddinDatabase, "SELECT RunName FROM AutoConnectionProfiles"));
        }

        [Fact]
        public void CopyToTheProjectDatabaseMakesItFromTheTemplateAndWritesThere()
        {
            Open();
            // A category is selected, yet the project receives both its profile and the category
            // itself.
            Select("Program data", "Mezzanine floor", "Floor joists");
            WhenDialog("Copy", d =>
            {
                ((RadioButton)d.Controls.Find("radioButton2", true)[0]).Checked = true;
                ((Button)d.Controls.Find("btnOk", true)[0]).PerformClick();
            });
            Strip("copyStripButton").PerformClick();
            Apply();

            // The project database is named after the drawing with an .mdb extension but is opened
            // with the SQLite3 driver.
            string project = Path.ChangeExtension(m_dwg, ".mdb");
            Assert.True(File.Exists(project));
            Assert.Equal("Mezzanine floor", Scalar("Driver=SQLite3;Database=" + project, "SELECT RunName FROM AutoConnectionProfiles"));
            Assert.Equal("Floor joists", Scalar("Driver=SQLite3;Database=" + project, "SELECT RunName FROM AutoConnectionCategories"));
            Assert.Equal(new[] { "Mezzanine floor" }, Select("Project data").Nodes.Cast<TreeNode>().Select(n => n.Text));
            // The rules database still has its three categories, so the source is untouched.
            Assert.Equal(3L, Convert.ToInt64(Scalar(eDSN.kRulesDatabase, "SELECT COUNT(*) FROM AutoConnectionCategories")));
        }

        [Fact]
        public void DeleteOfACategoryRemovesItAndItsConfigurationRows()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            Apply();
            // A category node's Tag holds the category key as an int.
            int category = (int)Select("User data", "My building", "Purlin trimmers").Tag;
            Strip("deleteStripButton").PerformClick();
            Apply();

            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionCategories WHERE [Key] = " + category)));
            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionConfig WHERE Category = " + category)));
            // Of the three copied configurations, the two in Purlin trimmers are removed, leaving
            // Roof apex's one.
            Assert.Equal(1L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionConfig")));
            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionParamSetItems_TrimmerConnection")));
            Assert.Equal(new[] { "Roof apex" }, Select("User data", "My building").Nodes.Cast<TreeNode>().Select(n => n.Text));
        }

        [Fact]
        public void ExportWritesTheProfileToAFileAndImportBringsItBack()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            Apply();
            string file = Path.Combine(m_dir, "export.mdb");
            // Export and import share one file, so the import reads exactly what the export wrote.
            SetSetting("ExportPath", file);
            SetSetting("ImportPath", file);
            Select("User data", "My building");
            // DialogForm is confirmed by clicking its AcceptButton, whatever that button is named.
            WhenDialog("DialogForm", d => ((Button)d.AcceptButton).PerformClick());
            Strip("exportStripButton").PerformClick();
            Assert.Equal("My building", Scalar("Driver=SQLite3;Database=" + file, "SELECT RunName FROM AutoConnectionProfiles"));
            Assert.Equal(3L, Convert.ToInt64(Scalar("Driver=SQLite3;Database=" + file, "SELECT COUNT(*) FROM AutoConnectionConfig")));

            // The profile node is still selected, so delete removes the whole profile, and the
            // count checked below drops to zero.
            Strip("deleteStripButton").PerformClick();
            Apply();
            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionProfiles")));
            Select("User data");
            WhenDialog("DialogForm", d => ((Button)d.AcceptButton).PerformClick());
            // Imported with the User data node selected, and Apply then writes the profile and its
            // two categories.
            Strip("importStripButton").PerformClick();
            Apply();
            Assert.Equal("My building", Scalar(eDSN.kAddinDatabase, "SELECT RunName FROM AutoConnectionProfiles"));
            Assert.Equal(2L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionCategories")));

            // The import rebuilds the tree; the view still switches and shows the imported profile.
            ((ToolStripButton)Find<ToolStrip>(m_form, "toolStrip2").Items["toolStripButton2"]).PerformClick();
            Assert.NotNull(Select("User data", "My building", "Purlin trimmers"));
        }

        [Fact]
        public void UseTellsTheHostTheDatabaseAndKeyOfTheProfileOrCategory()
        {
            Open();
            Select("Program data", "Cold-rolled building");
            Find<Button>(m_form, "btnUse").PerformClick();
            Select("Program data", "Mezzanine floor", "Floor joists");
            Find<Button>(m_form, "btnUse").PerformClick();
            // Each request carries the database as the integer value of eDSN and then the key:
            // profile 1 for Cold-rolled building and category 3 for Floor joists.
            Assert.Equal(new[] { "OnUseProfile " + (int)eDSN.kRulesDatabase + " 1", "OnUseCategory " + (int)eDSN.kRulesDatabase + " 3" }, m_kernel.Requests);
            Assert.Equal(ExitStatus.eUseConfiguration, m_form.ExitStatus);
        }

        [Fact]
        public void CategoryEditorAddsAndMovesRowsAndApplyWritesThem()
        {
            DataGridView grid = TrimmerGridOfAUserCopy();
            ToolStrip tools = (ToolStrip)grid.Parent.Controls["toolStrip1"];
            // The grid holds two rows before the add, so the new row is row 2, and upBtn moves it
            // to row 1.
            tools.Items["addBtn"].PerformClick();
            grid.CurrentCell = grid.Rows[2].Cells[1];
            tools.Items["upBtn"].PerformClick();
            Apply();

            Assert.Equal(new[] { "Trimmer connection", "Trimmer connection", "Double trimmer connection" },
                grid.Rows.Cast<DataGridViewRow>().Select(r => (string)r.Cells[3].Value));
            int category = (int)Select("User data", "My building", "Purlin trimmers").Tag;
            Assert.Equal(3L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionConfig WHERE Category = " + category)));
            // Reads the rule of the configuration with the largest key in the category.
            Assert.Equal("TrimmerConnectionDouble", Scalar(eDSN.kAddinDatabase, "SELECT RuleInternalName FROM AutoConnectionConfig WHERE Category = " + category + " ORDER BY [Key] DESC"));
        }

        [Fact]
        public void MovingARowDownTakesItsRuleParametersAndObjectOrderAlong()
        {
            // Edited in the rules database before copying, so the user copy inherits object order
            // 2 for configuration 2, which shows as "Secondary, main".
            Scalar(eDSN.kRulesDatabase, "UPDATE AutoConnectionConfig SET ObjectsOrderForJoints = 2 WHERE [Key] = 2");
            DataGridView grid = TrimmerGridOfAUserCopy();
            grid.CurrentCell = grid.Rows[0].Cells[1];
            ((ToolStrip)grid.Parent.Controls["toolStrip1"]).Items["downBtn"].PerformClick();
            Apply();

            // Cells[3] holds the rule and Cells[4] the object order. After the move, the order
            // value travels with its row rather than staying at its position.
            Assert.Equal(new[] { "Double trimmer connection", "Secondary, main", "Trimmer connection", "Main, secondary" },
                grid.Rows.Cast<DataGridViewRow>().SelectMany(r => new[] { (string)r.Cells[3].Value, (string)r.Cells[4].Value }));
            object trimmer = Scalar(eDSN.kAddinDatabase, "SELECT [Key] FROM AutoConnectionConfig WHERE RuleInternalName = 'TrimmerConnection'");
            // The trimmer's three parameter rows stay tied to its configuration after the move.
            Assert.Equal(3L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionParamSetItems_TrimmerConnection WHERE ConfigKey = " + trimmer)));
        }

        [Fact]
        public void DeletingARowDeletesItsRuleParameters()
        {
            DataGridView grid = TrimmerGridOfAUserCopy();
            grid.Rows[0].Selected = true;
            ((ToolStrip)grid.Parent.Controls["toolStrip1"]).Items["delBtn"].PerformClick();
            Apply();

            // Row 0 is the trimmer connection, and deleting it removes all of its parameter rows.
            Assert.Equal(0L, Convert.ToInt64(Scalar(eDSN.kAddinDatabase, "SELECT COUNT(*) FROM AutoConnectionParamSetItems_TrimmerConnection")));
        }

        [Fact]
        public void TheOnlyRowOfACategoryCanBeMovedNeitherUpNorDown()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            // No Apply is needed to edit the unwritten copy. Roof apex has one row, and with that
            // row both current and selected, up and down stay disabled.
            Select("User data", "My building", "Roof apex");
            DataGridView grid = Find<DataGridView>(m_form, "dataGridView1");
            grid.CurrentCell = grid.Rows[0].Cells[1];
            grid.Rows[0].Selected = true;
            ToolStrip tools = (ToolStrip)grid.Parent.Controls["toolStrip1"];
            Assert.Single(grid.Rows);
            Assert.False(tools.Items["downBtn"].Enabled);
            Assert.False(tools.Items["upBtn"].Enabled);
        }

        [Fact]
        public void DefaultSettingsButtonHandsTheRowsParametersToTheHostsPagesReadOnlyInProgramData()
        {
            Open();
            Select("Program data", "Cold-rolled building", "Purlin trimmers");
            DataGridView grid = Find<DataGridView>(m_form, "dataGridView1");
            grid.CurrentCell = grid.Rows[0].Cells[1];
            // Column 5 of row 0 is the default-settings button cell. The private click handler is
            // called through reflection with a hand-built event argument.
            grid.Parent.GetType().GetMethod("dataGridView1_CellContentClick", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(grid.Parent, new object[] { grid, new DataGridViewCellEventArgs(5, 0) });
            // The request ends in read-only because the row belongs to Program data.
            Assert.Equal(new[] { "OnShowAutoConnectionSituationPages TrimmerConnection 3 read-only" }, m_kernel.Requests);
        }

        [Fact]
        public void JointDefaultSettingsAddsARowForTheFirstRuleNotSet()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            Apply();
            ((ToolStripButton)((ToolStrip)Find<ToolStrip>(m_form, "toolStrip2")).Items["toolStripButton2"]).PerformClick();
            int category = (int)Select("User data", "My building", "Purlin trimmers").Tag;
            DataGridView grid = Find<DataGridView>(m_form, "dataGridView1");
            ((ToolStrip)grid.Parent.Controls["toolStrip1"]).Items["addBtn"].PerformClick();
            Apply();
            // The added setting takes TrimmerConnection, the first rule not yet set for the
            // category.
            Assert.Equal("TrimmerConnection", Scalar(eDSN.kAddinDatabase, "SELECT RuleInternalName FROM AutoConnectionRuleSettingsCategories WHERE Category = " + category));
        }

        [Fact]
        public void RenameRefusesANameAnotherProfileHasAndApplyWritesTheNewOne()
        {
            Open();
            CopyToUser("My building", "Program data", "Cold-rolled building");
            CopyToUser("My floor", "Program data", "Mezzanine floor");
            Apply();
            int profile = (int)Select("User data", "My floor").Tag;
            bool[] okEnabled = new bool[2];
            WhenDialog("RenameProfile", d =>
            {
                Button ok = (Button)d.Controls.Find("btnOk", true)[0];
                // okEnabled records the OK button before and after typing a name that the other
                // profile already has.
                okEnabled[0] = ok.Enabled;
                d.Controls.Find("txtName", true)[0].Text = "My building";
                okEnabled[1] = ok.Enabled;
                d.Controls.Find("txtName", true)[0].Text = "Floors";
                ok.PerformClick();
            });
            Strip("propertiesStripButton").PerformClick();
            Apply();

            Assert.Equal(new[] { true, false }, okEnabled);
            Assert.Equal("Floors", Scalar(eDSN.kAddinDatabase, "SELECT RunName FROM AutoConnectionProfiles WHERE [Key] = " + profile));
            // The rename keeps the profile's place among the user profiles.
            Assert.Equal(new[] { "My building", "Floors" }, Select("User data").Nodes.Cast<TreeNode>().Select(n => n.Text));
        }

        [Fact]
        public void NewKeysStartAtTheConfiguredStartAboveEveryKeyAndProgramDataIsReadOnly()
        {
            // Works on the data set alone, with no form.
            dsAdvance data = new dsAdvance();
            int key;
            // An empty table yields the configured start of 100000.
            data.AutoConnectionProfiles.getNextAvailableKey(out key);
            Assert.Equal(100000, key);
            dsAdvance.AutoConnectionProfilesRow row = data.AutoConnectionProfiles.AddAutoConnectionProfilesRow(100005, "A", "USR");
            data.AcceptChanges();
            // The deleted row still counts: 100005 is deleted but not yet written, so the next key
            // is 100006, not 100000.
            row.Delete();
            data.AutoConnectionProfiles.getNextAvailableKey(out key);
            Assert.Equal(100006, key);
            // Setting m_dsn to the rules database makes the data set read-only, and the user
            // database makes it writable.
            data.m_dsn = eDSN.kRulesDatabase;
            Assert.True(data.ReadOnly);
            data.m_dsn = eDSN.kAddinDatabase;
            Assert.False(data.ReadOnly);
        }
    }
}
