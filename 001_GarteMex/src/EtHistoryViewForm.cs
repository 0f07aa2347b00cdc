/*
 * Loads a history of tool runs from an XML file, shows it as a tree, and lets the user either pick
 * a recorded path to hand back or delete entries. The constructor reads the file into an
 * XmlDocument and a list of HistoryItem records, then builds one tree branch per record. Each
 * HistoryItem keeps its XmlNode, so a delete removes that node, saves the file, then reloads and
 * rebuilds everything. Choosing a path node stores it in returnPath, which the caller reads
 * through ReturnPath after the dialog closes with OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using System.Xml;

namespace GarteMex
{
    public class EtHistoryViewForm : Form
    {
        #region Private Fields

        private XmlDocument xml;
        private string historyFileName;
        private List<HistoryItem> historyItems;

        /// <summary>
        /// Static, so it is shared by every instance of the form: FormClosed stores the size and
        /// the next RestoreSize applies it.
        /// </summary>
        static Size lastSize = Size.Empty;  //optimize user experience by remembering the size from last use
        private string returnPath;
        /// <summary>
        /// Tag values for the Input, Input 2 and Output child nodes, telling IsAddToMapAllowed
        /// which path field to read; function nodes carry their HistoryItem as Tag instead.
        /// </summary>
        private const int tagInput = 1;
        private const int tagInput2 = 2;
        private const int tagOutput = 3;

        private IContainer components;
        private TreeView tvHistory;
        private Button bCancel;
        private ContextMenuStrip contextMenuInputOutput;
        private ToolStripMenuItem miAddToMap;
        private Button bAddToMap;
        private Button bDeleteAll;
        private ContextMenuStrip contextMenuFunction;
        private ToolStripMenuItem miDeleteFromHistory;

        #endregion

        public EtHistoryViewForm(string historyFile)
        {
            // InitializeComponent must run first, because RestoreSize sets Size and PopulateTree
            // uses tvHistory and the context menus it creates.
            InitializeComponent();

            RestoreSize();

            InitFromFile(historyFile);

            PopulateTree();
        }

        #region Private methods

        private void RestoreSize()
        {
            if (!lastSize.IsEmpty)
            {
                Size = lastSize;
            }
        }

        private void InitFromFile(string historyFile)
        {
            // A null path passes this check, but File.Exists returns false for null, so it still
            // ends in the "Cannot find file" exception.
            if (historyFile == "")
                throw new ArgumentException("historyFile cannot be empty!");
            if (!System.IO.File.Exists(historyFile))
                throw new ArgumentException("Cannot find file: " + historyFile);

            historyFileName = historyFile;

            try
            {
                xml = new XmlDocument();
                // With no resolver, the loader fetches no external DTDs or entities.
                xml.XmlResolver = null;
                xml.Load(historyFile);

                // Each child of the document element is one tool run, and its element name
                // becomes the function name.
                XmlNode root = xml.DocumentElement;
                historyItems = new List<HistoryItem>();

                // Every child must carry all five attributes. A missing one yields a null
                // attribute and throws, and Success must parse with Convert.ToBoolean, such as
                // "True" or "false"; either failure ends in the FormatException below.
                foreach (XmlNode child in root.ChildNodes)
                {
                    historyItems.Add(new HistoryItem
                    {
                        FunctionName = child.Name,
                        Input1 = child.Attributes["Input"].Value,
                        Input2 = child.Attributes["Input2"].Value,
                        Output = child.Attributes["Output"].Value,
                        Success = Convert.ToBoolean(child.Attributes["Success"].Value),
                        Parameters = child.Attributes["Parameters"].Value,
                        Node = child
                    });
                }
            }
            catch
            {
                // Parse errors and missing attributes both land here, and the original exception
                // is not passed on.
                throw new FormatException("History file is in invalid format!");
            }
        }

        private void PopulateTree()
        {
            tvHistory.Nodes.Clear();
            tvHistory.SelectedNode = null;

            foreach (var item in historyItems)
            {
                var funcNode = new TreeNode(item.FunctionName);

                // Only the three path nodes get a Tag and the add-to-map menu; the Parameters and
                // Success nodes keep a null Tag, so selecting them disables adding.
                var inputNode = funcNode.Nodes.Add("Input: " + item.Input1); 
                inputNode.Tag = tagInput;
                inputNode.ContextMenuStrip = contextMenuInputOutput;
                var input2Node = funcNode.Nodes.Add("Input 2: " + item.Input2); 
                input2Node.Tag = tagInput2;
                input2Node.ContextMenuStrip = contextMenuInputOutput;
                funcNode.Nodes.Add("Parameters: " + item.Parameters);
                funcNode.Nodes.Add("Success: " + item.Success.ToString());
                var outputNode = funcNode.Nodes.Add("Output: " + item.Output); 
                outputNode.Tag = tagOutput;
                outputNode.ContextMenuStrip = contextMenuInputOutput;
                // miDeleteFromHistory reads this Tag to find the XmlNode to remove.
                funcNode.Tag = item;
                funcNode.ContextMenuStrip = contextMenuFunction;

                tvHistory.Nodes.Add(funcNode);
            }
        }

        private bool IsAddToMapAllowed(TreeNode node)
        {
            // Function nodes fail this test because their Tag is a HistoryItem, so they return
            // false without touching returnPath.
            if (node?.Tag is int tag)
            {
                // An int tag is only set on children of a function node, so Parent is present
                // here.
                var item = node.Parent.Tag as HistoryItem;
                string path;
                switch (tag)
                {
                    case tagInput:
                        path = item?.Input1;
                        break;
                    case tagInput2:
                        path = item?.Input2;
                        break;
                    case tagOutput:
                        path = item?.Output;
                        break;
                    default:
                        path = "";
                        break;
                }
                // For example, selecting "Input 2: " when Input2 is empty clears returnPath and
                // returns false, so a stale path is not kept.
                if (!string.IsNullOrEmpty(path))
                {
                    returnPath = path;
                    return true;
                }
                else
                {
                    returnPath = "";
                    return false;
                }
            }

            return false;
        }

        private void DeleteNode(XmlNode node)
        {
            if (node == null)
                return;

            // Reloading from disk after saving rebuilds historyItems and the tree from the saved
            // file, which clears the current selection.
            xml.DocumentElement.RemoveChild(node);
            xml.Save(historyFileName);

            InitFromFile(historyFileName);
            PopulateTree();
        }

        private void DeleteAll()
        {
            // Replaces the whole document with an empty root, so the reload yields an empty list
            // and an empty tree.
            xml.LoadXml("<root/>");
            xml.Save(historyFileName);

            InitFromFile(historyFileName);
            PopulateTree();
        }

        #endregion // Private methods

        #region Public properties

        public string ReturnPath
        {
            get { return returnPath; }
        }

        #endregion // Public properties

        #region Event handlers

        private void tvHistory_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Parameters and Success nodes have a null Tag and fall to the else branch.
            if (e.Node?.Tag != null)
            {
                bAddToMap.Enabled = IsAddToMapAllowed(e.Node);
                miAddToMap.Enabled = bAddToMap.Enabled;
            }
            else
            {
                bAddToMap.Enabled = false;
                miAddToMap.Enabled = false;
            }
        }

        private void miDeleteFromHistory_Click(object sender, EventArgs e)
        {
            // If a child node is selected, its Tag is an int, the cast gives null, and DeleteNode
            // returns without doing anything.
            var item = tvHistory.SelectedNode?.Tag as HistoryItem;

            DeleteNode(item?.Node);
        }

        private void bDeleteAll_Click(object sender, EventArgs e)
        {
            if (System.Windows.Forms.MessageBox.Show(
                "Clear all history?  Please confirm.",
                System.Windows.Forms.Application.ProductName,
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question) == DialogResult.Yes)
            {
                DeleteAll();
            }
        }

        private void tvHistory_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // Right-clicking does not select a node by itself; this makes the context menu
            // handlers act on the node that was clicked.
            tvHistory.SelectedNode = e.Node;
        }

        private void bAddToMap_Click(object sender, EventArgs e)
        {
            // Checks again rather than trusting the button state, which also refreshes returnPath;
            // setting DialogResult closes the modal form.
            if (!IsAddToMapAllowed(tvHistory.SelectedNode))
                return;
            DialogResult = DialogResult.OK;
        }

        private void EtHistoryViewForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            lastSize = Size;
        }

        #endregion // Event handlers

        #region Windows Form Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new Container();
            this.tvHistory = new TreeView();
            this.contextMenuInputOutput = new ContextMenuStrip(this.components);
            this.miAddToMap = new ToolStripMenuItem();
            this.bCancel = new Button();
            this.bAddToMap = new Button();
            this.bDeleteAll = new Button();
            this.contextMenuFunction = new ContextMenuStrip(this.components);
            this.miDeleteFromHistory = new ToolStripMenuItem();
            this.contextMenuInputOutput.SuspendLayout();
            this.contextMenuFunction.SuspendLayout();
            this.SuspendLayout();
            // 
            // tvHistory
            // 
            this.tvHistory.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.tvHistory.Location = new Point(12, 12);
            this.tvHistory.Name = "tvHistory";
            this.tvHistory.Size = new Size(576, 340);
            this.tvHistory.TabIndex = 0;
            this.tvHistory.AfterSelect += new TreeViewEventHandler(this.tvHistory_AfterSelect);
            this.tvHistory.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.tvHistory_NodeMouseClick);
            // 
            // contextMenuInputOutput
            // 
            this.contextMenuInputOutput.Items.AddRange(new ToolStripItem[] { this.miAddToMap });
            this.contextMenuInputOutput.Name = "contextMenu";
            this.contextMenuInputOutput.Size = new Size(138, 26);
            // 
            // miAddToMap
            // 
            this.miAddToMap.Name = "miAddToMap";
            this.miAddToMap.Size = new Size(137, 22);
            this.miAddToMap.Text = "Add to map";
            this.miAddToMap.Click += new EventHandler(this.bAddToMap_Click);
            // 
            // bCancel
            // 
            this.bCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.bCancel.DialogResult = DialogResult.Cancel;
            this.bCancel.Location = new Point(515, 358);
            this.bCancel.Name = "bCancel";
            this.bCancel.Size = new Size(79, 23);
            this.bCancel.TabIndex = 1;
            this.bCancel.Text = "Close";
            this.bCancel.UseVisualStyleBackColor = true;
            // 
            // bAddToMap
            // 
            this.bAddToMap.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.bAddToMap.Location = new Point(430, 358);
            this.bAddToMap.Name = "bAddToMap";
            this.bAddToMap.Size = new Size(79, 23);
            this.bAddToMap.TabIndex = 2;
            this.bAddToMap.Text = "Add to Map";
            this.bAddToMap.UseVisualStyleBackColor = true;
            this.bAddToMap.Click += new EventHandler(this.bAddToMap_Click);
            // 
            // bDeleteAll
            // 
            this.bDeleteAll.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.bDeleteAll.Location = new Point(12, 358);
            this.bDeleteAll.Name = "bDeleteAll";
            this.bDeleteAll.Size = new Size(79, 23);
            this.bDeleteAll.TabIndex = 3;
            this.bDeleteAll.Text = "Clear History";
            this.bDeleteAll.UseVisualStyleBackColor = true;
            this.bDeleteAll.Click += new EventHandler(this.bDeleteAll_Click);
            // 
            // contextMenuFunction
            // 
            this.contextMenuFunction.Items.AddRange(new ToolStripItem[] { this.miDeleteFromHistory });
            this.contextMenuFunction.Name = "contextMenuFunction";
            this.contextMenuFunction.Size = new Size(176, 26);
            // 
            // miDeleteFromHistory
            // 
            this.miDeleteFromHistory.Name = "miDeleteFromHistory";
            this.miDeleteFromHistory.Size = new Size(175, 22);
            this.miDeleteFromHistory.Text = "Delete from history";
            this.miDeleteFromHistory.Click += new EventHandler(this.miDeleteFromHistory_Click);
            // 
            // EtHistoryViewForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(600, 393);
            this.Controls.Add(this.bDeleteAll);
            this.Controls.Add(this.bAddToMap);
            this.Controls.Add(this.bCancel);
            this.Controls.Add(this.tvHistory);
            this.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new Size(287, 289);
            this.Name = "EtHistoryViewForm";
            this.ShowInTaskbar = false;
            this.Text = "VelriVan History";
            this.FormClosed += new FormClosedEventHandler(this.EtHistoryViewForm_FormClosed);
            this.contextMenuInputOutput.ResumeLayout(false);
            this.contextMenuFunction.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }

    /// <summary>
    /// One parsed history entry; Node points back into the loaded XmlDocument so the entry can be
    /// removed from it.
    /// </summary>
    class HistoryItem
    {
        public string FunctionName { get; set; }
        public string Input1 { get; set; }
        public string Input2 { get; set; }
        public string Output { get; set; }
        public bool Success { get; set; }
        public string Parameters { get; set; }
        public XmlNode Node { get; set; }
    }
}
