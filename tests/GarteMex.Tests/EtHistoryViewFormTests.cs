/*
 * Tests drive EtHistoryViewForm through its private controls, reached by reflection, against a
 * temporary history XML file that each test instance writes in its constructor and deletes in
 * Dispose. The file holds two runs: Buffer, which succeeded and has an empty Input2, and Clip,
 * which failed. Each test opens the form non-modally and pumps pending messages once before
 * checking the tree, Add to Map, deletion, clearing, and the constructor's errors.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using GarteMex;
using Xunit;

public class EtHistoryViewFormTests : IDisposable
{
    /// <summary>
    /// A new GUID per test instance gives each test its own file, so deleting or rewriting it in
    /// one test never affects another.
    /// </summary>
    readonly string file = Path.Combine(Path.GetTempPath(), "hist_" + Guid.NewGuid().ToString("N") + ".xml");

    public EtHistoryViewFormTests()
    {
        // Written as XmlDocument.Save writes it: with an XML declaration before the root.
        var doc = new XmlDocument();
        doc.LoadXml("<History>" +
            "<Buffer Input='/data/roads.shp' Input2='' Output='/out/roads_buf.shp' Success='True' Parameters='Distance=10' />" +
            "<Clip Input='/data/a.shp' Input2='/data/clip.shp' Output='/out/o.shp' Success='False' Parameters='' /></History>");
        doc.InsertBefore(doc.CreateXmlDeclaration("1.0", "utf-8", null), doc.DocumentElement);
        doc.Save(file);
    }

    public void Dispose() => File.Delete(file);

    /// <summary>
    /// Reads a non-public instance field by name; a misspelled name makes GetField return null and
    /// the call throw, and a wrong T fails the cast.
    /// </summary>
    static T Get<T>(Form f, string name) =>
        (T)f.GetType().GetField(name, System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(f);

    static EtHistoryViewForm Open(string path)
    {
        var form = new EtHistoryViewForm(path);
        form.Show();
        // Processes queued window messages so handlers raised by Show run before the asserts
        // inspect the tree.
        Application.DoEvents();
        return form;
    }

    [Fact]
    public void ShowsEachRunWithItsLeaves()
    {
        using (var form = Open(file))
        {
            var tree = Get<TreeView>(form, "tvHistory");
            Assert.Equal(new[] { "Buffer", "Clip" }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
            // Leaves come in a fixed order (Input, Input 2, Parameters, Success, Output), so index
            // 4 is always the Output leaf that later tests select.
            Assert.Equal(new[] { "Input: /data/a.shp", "Input 2: /data/clip.shp", "Parameters: ", "Success: False", "Output: /out/o.shp" },
                tree.Nodes[1].Nodes.Cast<TreeNode>().Select(n => n.Text));
        }
    }

    [Fact]
    public void AddToMapReturnsTheChosenPath()
    {
        using (var form = Open(file))
        {
            var tree = Get<TreeView>(form, "tvHistory");
            var addButton = Get<Button>(form, "bAddToMap");
            tree.SelectedNode = tree.Nodes[0].Nodes[1];   // Input 2 is empty: nothing to add
            Assert.False(addButton.Enabled);
            // Index 4 of Buffer is its Output leaf, "/out/roads_buf.shp", which is non-empty and
            // so enables the button.
            tree.SelectedNode = tree.Nodes[0].Nodes[4];
            Assert.True(addButton.Enabled);
            addButton.PerformClick();
            Assert.Equal(DialogResult.OK, form.DialogResult);
            Assert.Equal("/out/roads_buf.shp", form.ReturnPath);
        }
    }

    [Fact]
    public void DeleteFromHistoryRewritesTheFileWithoutTheRun()
    {
        using (var form = Open(file))
        {
            var tree = Get<TreeView>(form, "tvHistory");
            tree.SelectedNode = tree.Nodes[0];
            Get<ToolStripMenuItem>(form, "miDeleteFromHistory").PerformClick();
            Assert.Equal(new[] { "Clip" }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
            var doc = new XmlDocument();
            doc.Load(file);
            Assert.Equal(new[] { "Clip" }, doc.DocumentElement.ChildNodes.Cast<XmlNode>().Select(n => n.Name));
        }
    }

    [Fact]
    public void ClearHistoryAsksThenEmptiesTheFile()
    {
        using (var form = Open(file))
        {
            // Answers the confirmation box with Yes once it is up.
            var timer = new Timer { Interval = 200 };
            // PerformClick at 119 does not return until the confirmation closes; this Windows
            // Forms timer still ticks on the UI thread during that modal wait and closes any other
            // visible form with Yes.
            timer.Tick += (s, e) =>
            {
                foreach (Form open in Application.OpenForms.Cast<Form>().ToList())
                    if (open != form && open.Visible)
                    {
                        timer.Stop();
                        open.DialogResult = DialogResult.Yes;
                    }
            };
            timer.Start();
            var tree = Get<TreeView>(form, "tvHistory");
            tree.SelectedNode = tree.Nodes[0].Nodes[4];
            Get<Button>(form, "bDeleteAll").PerformClick();
            timer.Dispose();
            Assert.Empty(tree.Nodes);
            var doc = new XmlDocument();
            doc.Load(file);
            // A cleared file keeps an empty element named "root" rather than the original
            // "History".
            Assert.Equal("root", doc.DocumentElement.Name);
            Assert.False(doc.DocumentElement.HasChildNodes);
            // The cleared runs' paths are gone: Add to Map keeps the dialog open.
            Get<Button>(form, "bAddToMap").PerformClick();
            Assert.NotEqual(DialogResult.OK, form.DialogResult);
        }
    }

    [Fact]
    public void MissingEmptyOrMalformedFilesRaiseTheirErrors()
    {
        Assert.Equal("historyFile cannot be empty!", Assert.Throws<ArgumentException>(() => new EtHistoryViewForm("")).Message);
        Assert.Equal("Cannot find file: " + file + ".no", Assert.Throws<ArgumentException>(() => new EtHistoryViewForm(file + ".no")).Message);
        // Overwrites the fixture with a Success value of "1" instead of True or False, which the
        // constructor must reject with FormatException.
        File.WriteAllText(file, "<History><Buffer Input='a' Input2='' Output='b' Success='1' Parameters='' /></History>");
        Assert.Throws<FormatException>(() => new EtHistoryViewForm(file));
    }
}
