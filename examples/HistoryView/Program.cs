// Example: opens the results-history dialog (001_GarteMex) on the history file named on the command line
// and prints the dataset path chosen with "Add to Map".
using System;
using System.Windows.Forms;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        using (var dialog = new GarteMex.EtHistoryViewForm(args[0]))
        {
            if (dialog.ShowDialog() == DialogResult.OK)
                Console.WriteLine(dialog.ReturnPath);
        }
    }
}
