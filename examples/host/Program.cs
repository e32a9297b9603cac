// The example that plays the hosts for the add-in: Excel (through the Excel stand-in) and the
// trading platform (through its stand-in). It loads the add-in by its ProgId as Excel loads a COM
// add-in, runs the Windows Forms message loop (the dialogs are real windows on the display) and
// reads commands from standard input, one a line, running each on the UI thread.
using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using BraveNex;
using Extensibility;
using Microsoft.Office.Core;
using Excel = Microsoft.Office.Interop.Excel;

static class Host
{
    static Excel.Application excel;
    static IDTExtensibility2 addIn;
    static Form ui;

    [STAThread]
    static void Main()
    {
        // Excel's window: the user's clicks in the sheet take the focus from the add-in's dialogs.
        ui = new Form { Text = "Excel", Width = 240, Height = 60, StartPosition = FormStartPosition.Manual };
        ui.Show();
        excel = new Excel.Application();
        System.Reflection.Assembly.Load("TaldeDex");
        addIn = (IDTExtensibility2)Microsoft.VisualBasic.Interaction.CreateObject("TaldeDex.Connect");
        Array custom = new object[0];
        addIn.OnConnection(excel, ext_ConnectMode.ext_cm_Startup, null, ref custom);
        Console.WriteLine("loaded; commands: click, type, select, sheet, book, show, quote, position, shutdown, start, quit");
        new Thread(ReadCommands) { IsBackground = true }.Start();
        Application.Run();
    }

    static void ReadCommands()
    {
        string line;
        while ((line = Console.ReadLine()) != null && line.Trim() != "quit")
            if (line.Trim() != "")
                ui.Invoke((Action)(() => Run(line.Trim())));
        ui.Invoke((Action)(() => Run("quit")));
    }

    static void Run(string line)
    {
        string[] words = line.Split(' ');
        string rest = line.Substring(words[0].Length).Trim();
        try
        {
            switch (words[0])
            {
                case "click": Click(rest); break;
                case "type":
                    string text = rest.Substring(words[1].Length).Trim();
                    excel.ActiveSheet.Range(words[1]).Formula = text;
                    Console.WriteLine($"typed {text} into {words[1]}");
                    break;
                case "select":
                    ui.Activate(); // the click in the sheet: let the dialogs see their deactivation first
                    for (int i = 0; i < 10; i++) { Application.DoEvents(); Thread.Sleep(20); }
                    excel.ActiveSheet.Range(rest).Select();
                    Console.WriteLine("selected " + excel.Selection.Address());
                    break;
                case "sheet":
                    var sheet = excel.ActiveWorkbook.Worksheets.Cast<Excel.Worksheet>().FirstOrDefault(s => s.Name == rest);
                    if (sheet == null) (sheet = excel.ActiveWorkbook.Worksheets.Add()).Name = rest;
                    sheet.Activate();
                    Console.WriteLine("sheet " + excel.ActiveSheet.Name);
                    break;
                case "book":
                    var book = excel.Workbooks.Cast<Excel.Workbook>().FirstOrDefault(b => b.Name == rest);
                    if (book == null) (book = excel.Workbooks.Add()).Name = rest;
                    book.Activate();
                    Console.WriteLine("book " + excel.ActiveWorkbook.Name);
                    break;
                case "show":
                    foreach (Excel.Range cell in excel.ActiveSheet.UsedRange)
                        if (cell.Formula != "")
                            Console.WriteLine($"{cell.Address()}\t{cell.Formula}\t{cell.Text}");
                    break;
                case "quote":
                    STIPlatform.SetQuote(words[1], words.Skip(2).ToArray());
                    Console.WriteLine("quote " + rest);
                    break;
                case "position":
                    STIPlatform.SetPosition(words[1], words[2], words[3], words.Skip(4).ToArray());
                    Console.WriteLine("position " + rest);
                    break;
                case "shutdown": STIPlatform.Shutdown(); Console.WriteLine("platform down"); break;
                case "start": STIPlatform.Start(); Console.WriteLine("platform up"); break;
                case "quit":
                    Array custom = new object[0];
                    addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, ref custom);
                    excel.Quit();
                    Console.WriteLine("add-in unloaded, RTD servers terminated");
                    Application.Exit();
                    break;
                default: Console.WriteLine("unknown command: " + words[0]); break;
            }
        }
        catch (Exception e)
        {
            Console.WriteLine($"{words[0]} failed: {e.Message}");
        }
    }

    // Clicks the add-in's button with this caption, in whichever menu of the menu bar holds it.
    static void Click(string caption)
    {
        var button = excel.CommandBars["Worksheet Menu Bar"].Controls.Cast<CommandBarControl>()
            .OfType<CommandBarPopup>().SelectMany(p => p.Controls.Cast<CommandBarControl>())
            .FirstOrDefault(c => c.Caption == caption);
        if (button == null) Console.WriteLine("no button " + caption);
        else if (!button.Enabled) Console.WriteLine(caption + " is disabled");
        else { button.Execute(); Console.WriteLine("clicked " + caption); }
    }
}
