/*
 * These tests drive the connection manager and the necessary views dialog the way the host does,
 * against a private copy of the SQLite databases that the static constructor prepares once. Each
 * connection manager is started under one shared owner window, with a kernel object whose Requests
 * list records the commands the dialog sends to the host. Controls are found by name, and tree
 * nodes by the path of their texts. Parallel runs are switched off for the whole assembly because
 * the tests share that window, the database copy and the state that the dialogs restore on their
 * next start.
 */
using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AstNecessaryViewsConfig;
using AstSTEELAUTOMATIONLib;
using DotNetDialogs;
using DotNetRoots;
using DSCROOTSCOMLib;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DotNetDialogs.Tests
{
    public class DialogTests
    {
        /// <summary>
        /// The dialogs read a copy of the built databases in which the trimmers hold two more joints:
        /// a rule joint (its name in Rules2nd) and a joint with no run name anywhere.
        /// </summary>
        static DialogTests()
        {
            AstRegistry.registerPaths();
            // A new random temporary directory gets the copies, so the rows inserted below never
            // touch the built databases and every run starts from them again.
            string db = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(db);
            foreach (string file in Directory.GetFiles(DataSources.DatabaseDirectory, "*.sqlite"))
                File.Copy(file, Path.Combine(db, Path.GetFileName(file)));
            // The directory is switched before any connection string is built from DataSources
            // below.
            DataSources.DatabaseDirectory = db;
            using (OdbcConnection connection = new OdbcConnection(DataSources.getDBConnectionString(eDSN.DSN_BOLTS_DETAILS)))
            {
                connection.Open();
                // Each pair is a joint name and the value for the hrl parameter, given as text and
                // parsed: TrimmerPlate gets 1 and Unnamed gets 0. ODBC binds the ? markers by
                // position, so the parameters must be added in this order, name first.
                foreach (string[] joint in new[] { new[] { "TrimmerPlate", "1" }, new[] { "Unnamed", "0" } })
                {
                    OdbcCommand insert = new OdbcCommand("INSERT INTO ConnectionCenter_Joints VALUES (?, '2', 'IconJoint', ?, NULL, NULL, 10)", connection);
                    insert.Parameters.AddWithValue("@name", joint[0]);
                    insert.Parameters.AddWithValue("@hrl", int.Parse(joint[1]));
                    insert.ExecuteNonQuery();
                }
                // This row gives TrimmerPlate the text "Trimmer end plate", which is what the tree
                // test expects under Trimmers. Unnamed gets no row here, and that test lists no
                // node for it.
                new OdbcCommand("INSERT INTO Rules2nd VALUES ('TrimmerPlate', 'Trimmer end plate')", connection).ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Searches all nested controls and returns the first match. It throws if no control has
        /// the name, or if that control is not a T.
        /// </summary>
        static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true)[0];
        }

        /// <summary>
        /// Starts at the first root node and, for each text, moves to the first child whose Text
        /// matches. For example, ("Trimmers", "Trimmer connection") goes root, then Trimmers, then
        /// Trimmer connection. An empty path returns the root, and a missing text makes First
        /// throw.
        /// </summary>
        static TreeNode Node(TreeView tree, params string[] path)
        {
            TreeNode node = tree.Nodes[0];
            foreach (string text in path)
                node = node.Nodes.Cast<TreeNode>().First(n => n.Text == text);
            return node;
        }

        /// <summary>
        /// One owner window serves every test. It is created and shown on the first start and is
        /// never closed.
        /// </summary>
        static Form s_hostWindow;

        /// <summary>The connection manager as the host starts it, owned by its window, with its kernel object.</summary>
        static Form StartConnectionManager(AstDotNetExchangeUtilitiesClass kernel)
        {
            if (s_hostWindow == null)
            {
                s_hostWindow = new Form();
                s_hostWindow.Show();
            }
            IntPtr handle;
            DotNetDialogsStart start = new DotNetDialogsStart();
            // The owner's handle is passed as a 64-bit value and the dialog's handle comes back
            // through the out parameter. Control.FromHandle can turn it into the Form because the
            // dialog is a window of this process.
            start.RunConnectionManagerDialog(s_hostWindow.Handle.ToInt64(), out handle);
            start.SetKernelEvents(kernel);
            // Handles the window messages already queued, so the dialog is set up before its
            // controls are read.
            Application.DoEvents();
            return (Form)Control.FromHandle(handle);
        }

        /// <summary>
        /// Selects the node at the path, clicks Use and returns what the kernel recorded. For
        /// example, ("Trimmers", "Trimmer connection") gives two requests, the first being
        /// DestroyAstorCommandDialog.
        /// </summary>
        static string[] UseJoint(params string[] path)
        {
            AstDotNetExchangeUtilitiesClass kernel = new AstDotNetExchangeUtilitiesClass();
            Form dialog = StartConnectionManager(kernel);
            TreeView tree = Find<TreeView>(dialog, "treeView");
            tree.SelectedNode = Node(tree, path);
            Find<Button>(dialog, "buttonUse").PerformClick();
            Application.DoEvents();
            return kernel.Requests.ToArray();
        }

        [Fact]
        public void TreeHoldsTheCategoriesAndNamedJointsOfTheDatabase()
        {
            using (Form dialog = StartConnectionManager(new AstDotNetExchangeUtilitiesClass()))
            {
                TreeView tree = Find<TreeView>(dialog, "treeView");
                Assert.Equal("Connection Manager", dialog.Text);
                // These are the children of the tree's single root node, in the order the dialog
                // adds them.
                Assert.Equal(new[] { "Cold-rolled restraints", "Trimmers", "Mezzanine floors" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
                Assert.Equal(new[] { "Trimmer connection", "Double trimmer connection", "Trimmer end plate" },
                    Node(tree, "Trimmers").Nodes.Cast<TreeNode>().Select(n => n.Text));
            }
        }

        [Fact]
        public void SelectingAJointShowsItsPictureAndDescription()
        {
            using (Form dialog = StartConnectionManager(new AstDotNetExchangeUtilitiesClass()))
            {
                TreeView tree = Find<TreeView>(dialog, "treeView");
                tree.SelectedNode = Node(tree, "Mezzanine floors", "Mezzanine floor - inset");
                Assert.StartsWith("Mezzanine floor joists set in", Find<RichTextBox>(dialog, "richTextBox").Text);
                Assert.NotNull(Find<PictureBox>(dialog, "pictureBox").Image);
                Assert.True(Find<Button>(dialog, "buttonUse").Enabled);
                // Selecting a category rather than a joint clears the description and disables
                // Use.
                tree.SelectedNode = Node(tree, "Mezzanine floors");
                Assert.Equal("", Find<RichTextBox>(dialog, "richTextBox").Text);
                Assert.False(Find<Button>(dialog, "buttonUse").Enabled);
            }
        }

        [Fact]
        public void UseSendsTheJointsCommandToTheHostAndClosesTheDialog()
        {
            // A joint with no rule name is created with _AstM4CrConByVb and its name. The rule
            // joint inserted by the static constructor is created with _AstM4CrConByRule, the 1
            // stored for it and its name TrimmerPlate.
            Assert.Equal(new[] { "DestroyAstorCommandDialog", "CallASCommand _AstM4CrConByVb TrimmerConnection" }, UseJoint("Trimmers", "Trimmer connection"));
            Assert.Equal(new[] { "DestroyAstorCommandDialog", "CallASCommand _AstM4CrConByRule 1 TrimmerPlate" }, UseJoint("Trimmers", "Trimmer end plate"));
        }

        [Fact]
        public void TheNextStartSelectsTheJointLastUsed()
        {
            // The joint last used carries over from one start of the dialog to the next, so this
            // Use decides what the new dialog selects.
            UseJoint("Cold-rolled restraints", "Roof apex tie");
            using (Form dialog = StartConnectionManager(new AstDotNetExchangeUtilitiesClass()))
                Assert.Equal("Roof apex tie", Find<TreeView>(dialog, "treeView").SelectedNode.Text);
        }

        [Fact]
        public void TheNextStartRestoresAWiderWindowAndItsSplitter()
        {
            Form dialog = StartConnectionManager(new AstDotNetExchangeUtilitiesClass());
            // The window is widened first, and the layout is applied, so that a splitter distance
            // of 1000 fits inside the container.
            dialog.Size = new System.Drawing.Size(1400, 800);
            Application.DoEvents();
            Find<SplitContainer>(dialog, "splitContainer").SplitterDistance = 1000;
            TreeView tree = Find<TreeView>(dialog, "treeView");
            tree.SelectedNode = Node(tree, "Trimmers", "Trimmer connection");
            // Use closes the dialog, and the next start is expected to restore its size and
            // splitter distance from this one.
            Find<Button>(dialog, "buttonUse").PerformClick();
            Application.DoEvents();

            using (Form again = StartConnectionManager(new AstDotNetExchangeUtilitiesClass()))
                Assert.Equal(1000, Find<SplitContainer>(again, "splitContainer").SplitterDistance);
        }

        [Fact]
        public void CancelSendsNoCommand()
        {
            AstDotNetExchangeUtilitiesClass kernel = new AstDotNetExchangeUtilitiesClass();
            Form dialog = StartConnectionManager(kernel);
            // Cancel still asks the host to destroy the command dialog, but sends no create
            // command.
            Find<Button>(dialog, "buttonCancel").PerformClick();
            Application.DoEvents();
            Assert.Equal(new[] { "DestroyAstorCommandDialog" }, kernel.Requests);
        }

        /// <summary>Runs the views dialog as the host does; the action works it once it shows.</summary>
        static void RunViewsDialog(Action<Form> action)
        {
            // The action has to run while RunDialog is showing the dialog. A Windows Forms timer
            // ticks on this thread's message loop, so it polls every 200 ms until a visible
            // NecessaryViewsDlg is open.
            Timer timer = new Timer();
            timer.Interval = 200;
            timer.Tick += (s, e) =>
            {
                Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f is NecessaryViewsDlg && f.Visible);
                if (dialog == null)
                    return;
                // The timer is disposed before the action runs, so no further tick can call the
                // action a second time.
                timer.Dispose();
                action(dialog);
            };
            timer.Start();
            new AstNecessaryViewsConfigStart().RunDialog(0);
        }

        static bool[] Views(Form dialog)
        {
            // The flags come back in the order Front, Top, Bottom, Left, Right, Back, and the
            // expected arrays follow that order.
            return new[] { "Front", "Top", "Bottom", "Left", "Right", "Back" }.Select(v => Find<CheckBox>(dialog, "checkBox" + v).Checked).ToArray();
        }

        [Fact]
        public void ViewsAreSavedOnOkOnlyAndShownAgain()
        {
            // The first run unchecks Top and confirms with OK. The second unchecks Left but
            // cancels. The third records what it shows and then checks Top again with OK. With all
            // views checked at the start, the third run shows Top off and Left still on: {true,
            // false, true, true, true, true}.
            RunViewsDialog(d => { Find<CheckBox>(d, "checkBoxTop").Checked = false; Find<Button>(d, "buttonOK").PerformClick(); });
            RunViewsDialog(d => { Find<CheckBox>(d, "checkBoxLeft").Checked = false; Find<Button>(d, "buttonCancel").PerformClick(); });
            bool[] shown = null;
            RunViewsDialog(d => { shown = Views(d); Find<CheckBox>(d, "checkBoxTop").Checked = true; Find<Button>(d, "buttonOK").PerformClick(); });
            Assert.Equal(new[] { true, false, true, true, true, true }, shown);
        }
    }
}
