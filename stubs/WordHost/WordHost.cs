// Stand-in for the Word word processor hosting a VSTO add-in: loads KindleCreateAddIn.dll in an
// AppDomain whose configuration file is the add-in's .dll.config, starts ThisAddIn as VSTO does,
// loads its ribbon XML and calls the callbacks that the XML names, runs a Windows Forms message
// loop, and takes typed commands from standard input (the README lists them).
// Usage: WordHost.exe [path of KindleCreateAddIn.dll]
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Linq;
using Microsoft.Office.Core;
using Word = Microsoft.Office.Interop.Word;

public static class WordHost
{
    [STAThread]
    public static int Main(string[] args)
    {
        string addIn = Path.GetFullPath(args.Length > 0 ? args[0] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KindleCreateAddIn.dll"));
        if (AppDomain.CurrentDomain.IsDefaultAppDomain())
        {
            AppDomainSetup setup = new AppDomainSetup
            {
                ApplicationBase = Path.GetDirectoryName(addIn),
                ConfigurationFile = addIn + ".config"
            };
            AppDomain domain = AppDomain.CreateDomain("KindleCreateAddIn", null, setup);
            return domain.ExecuteAssembly(Assembly.GetExecutingAssembly().Location, new[] { addIn });
        }
        Host host = new Host(addIn);
        return host.Run(Console.In, Console.Out);
    }
}

/// <summary>The ribbon that the add-in's onLoad callback receives.</summary>
public class RibbonUI : IRibbonUI
{
    public readonly List<string> Invalidated = new List<string>();
    /// <summary>
    /// In this stub Invalidate and InvalidateControl only record the id, with "*" for the whole
    /// ribbon. In Office they also make the ribbon call the controls' get callbacks again; here
    /// those run only when a command such as label asks.
    /// </summary>
    public void Invalidate() { Invalidated.Add("*"); }
    public void InvalidateControl(string ControlID) { Invalidated.Add(ControlID); }
}

public class RibbonControl : IRibbonControl
{
    public RibbonControl(string id) { Id = id; }
    public string Id { get; private set; }
    /// <summary>
    /// In this stub Context is always null and Tag always empty. In Office, Context gives the
    /// window holding the control and Tag gives the control's tag attribute from the XML.
    /// </summary>
    public object Context { get { return null; } }
    public string Tag { get { return ""; } }
}

public class Factory : Microsoft.Office.Tools.Word.ApplicationFactory
{
    /// <summary>
    /// In this stub each factory method ignores its arguments and returns a new object tied to no
    /// host. VSTO's factory binds what it makes to the running application.
    /// </summary>
    public Microsoft.Office.Tools.Ribbon.RibbonFactory GetRibbonFactory() { return new Microsoft.Office.Tools.Ribbon.RibbonFactory(); }
    public Microsoft.Office.Tools.CustomTaskPaneCollection CreateCustomTaskPaneCollection(IServiceProvider serviceProvider, object host, string primaryCookie, string identifier, object containerComponent) { return new Microsoft.Office.Tools.CustomTaskPaneCollection(); }
    public Microsoft.Office.Tools.SmartTagCollection CreateSmartTagCollection(IServiceProvider serviceProvider, object host, string primaryCookie, string identifier, object containerComponent) { return new Microsoft.Office.Tools.SmartTagCollection(); }
}

/// <summary>Hands the add-in its host's Application, as VSTO's service provider does.</summary>
public class HostServices : IServiceProvider
{
    private readonly Word.Application app;
    public HostServices(Word.Application app) { this.app = app; }
    public object GetService(Type serviceType) { return serviceType == typeof(Word.Application) ? app : null; }
}

public class Host
{
    public readonly Word.Application App = new Word.Application();
    public readonly RibbonUI Ribbon = new RibbonUI();
    public Microsoft.Office.Tools.AddInBase AddIn;
    public object RibbonObject;
    public XDocument RibbonXml;
    private readonly string addInPath;
    public TextWriter output = Console.Out;

    public Host(string addInPath) { this.addInPath = addInPath; }

    /// <summary>Loads and starts the add-in as VSTO does.</summary>
    public void Start()
    {
        Assembly assembly = Assembly.LoadFrom(addInPath);
        Type type = assembly.GetTypes().First(t => typeof(Microsoft.Office.Tools.AddInBase).IsAssignableFrom(t));
        AddIn = (Microsoft.Office.Tools.AddInBase)Activator.CreateInstance(type, new Factory(), new HostServices(App));
        AddIn.RunInitialize();
        // As VSTO does, the ribbon is made and loaded before Startup.
        RibbonObject = AddIn.RunCreateRibbonExtensibilityObject();
        RibbonXml = XDocument.Parse(((IRibbonExtensibility)RibbonObject).GetCustomUI("Microsoft.Word.Document"));
        string onLoad = (string)RibbonXml.Root.Attribute("onLoad");
        if (onLoad != null) Call(onLoad, Ribbon);
        AddIn.RunFinishInitialization();
    }

    public int Run(TextReader input, TextWriter output)
    {
        this.output = output;
        Form window = new Form { Text = "Word", ShowInTaskbar = false, WindowState = FormWindowState.Minimized };
        window.Load += delegate
        {
            // Commands are read from the start, so that they can answer a dialog that the
            // add-in's startup shows.
            Thread reader = new Thread(() =>
            {
                string line;
                while ((line = input.ReadLine()) != null)
                {
                    string command = line;
                    // Waits only until the command starts: one that opens a dialog goes on while
                    // the next commands answer it.
                    ManualResetEvent started = new ManualResetEvent(false);
                    window.BeginInvoke((Action)(() => { started.Set(); Execute(command); }));
                    started.WaitOne();
                    Thread.Sleep(200);
                    if (command.Trim() == "quit") return;
                }
                window.BeginInvoke((Action)(() => Execute("quit")));
            });
            reader.IsBackground = true;
            reader.Start();
            window.BeginInvoke((Action)(() =>
            {
                try { Start(); output.WriteLine("started"); }
                catch (Exception e) { output.WriteLine("start failed: " + e); }
                output.Flush();
            }));
        };
        Application.Run(window);
        return 0;
    }

    private XElement Control(string id)
    {
        return RibbonXml.Descendants().FirstOrDefault(e => (string)e.Attribute("id") == id);
    }

    /// <summary>Calls the ribbon callback by the name that the XML gives it.</summary>
    public object Call(string name, params object[] args)
    {
        MethodInfo method = RibbonObject.GetType().GetMethod(name, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.IgnoreCase);
        if (method == null) throw new MissingMethodException("No ribbon callback " + name);
        try { return method.Invoke(RibbonObject, args); }
        catch (TargetInvocationException e) { throw e.InnerException; }
    }

    public object Callback(string id, string attribute, params object[] args)
    {
        XElement control = Control(id);
        if (control == null) throw new ArgumentException("No control " + id);
        string name = (string)control.Attribute(attribute);
        if (name == null) throw new ArgumentException(id + " has no " + attribute);
        return Call(name, new object[] { new RibbonControl(id) }.Concat(args).ToArray());
    }

    public void Execute(string line)
    {
        string[] words = line.Trim().Split(new[] { ' ' }, 2);
        string arg = words.Length > 1 ? words[1].Trim() : "";
        try
        {
            switch (words[0])
            {
                case "": break;
                case "open": App.Documents.Open(arg); output.WriteLine("opened " + App.ActiveDocument.FullName); break;
                case "new": App.Documents.Add(); output.WriteLine("new " + App.ActiveDocument.FullName); break;
                case "select": select(arg); break;
                case "click": Callback(arg, "onAction"); output.WriteLine("clicked " + arg); break;
                case "choose":
                    string[] g = arg.Split(' ');
                    XElement item = Control(g[0]).Elements().FirstOrDefault(e => (string)e.Attribute("id") == g[1]);
                    int index = item == null ? -1 : item.ElementsBeforeSelf().Count();
                    Callback(g[0], "onAction", g[1], index);
                    output.WriteLine("chose " + arg);
                    break;
                case "label": output.WriteLine(arg + ": " + Callback(arg, "getLabel")); break;
                case "enabled": output.WriteLine(arg + ": " + (Control(arg).Attribute("getEnabled") == null ? true : Callback(arg, "getEnabled"))); break;
                case "items": items(arg); break;
                case "image": output.WriteLine(arg + ": " + describe(image(arg))); break;
                case "save":
                    if (arg != "") App.ActiveDocument.SaveAs2(arg); else App.ActiveDocument.Save();
                    output.WriteLine("saved " + App.ActiveDocument.FullName);
                    break;
                case "show": show(); break;
                case "forms": foreach (Form f in Application.OpenForms) output.WriteLine("form " + f.GetType().Name + ": " + f.Text); break;
                case "press": press(arg); break;
                case "quit": AddIn.RunShutdown(); App.Quit(); output.WriteLine("bye"); output.Flush(); Environment.Exit(0); break;
                default: output.WriteLine("unknown command " + words[0]); break;
            }
        }
        catch (Exception e)
        {
            output.WriteLine("error: " + e.GetType().Name + ": " + e.Message + " (" + (e.StackTrace ?? "").Split('\n')[0].Trim() + ")");
        }
        output.Flush();
    }

    private void select(string arg)
    {
        int[] n = arg.Split(' ').Select(int.Parse).ToArray();
        Word.Paragraphs paragraphs = App.ActiveDocument.Paragraphs;
        int first = paragraphs[n[0]].Range.Start, last = paragraphs[n.Length > 1 ? n[1] : n[0]].Range.End;
        App.ActiveDocument.Range(first, n.Length > 1 ? last : first).Select();
        output.WriteLine("selected " + arg);
    }

    private void items(string gallery)
    {
        XElement control = Control(gallery);
        List<string> fixedItems = control.Elements().Where(e => e.Name.LocalName == "item").Select(e => (string)e.Attribute("id")).ToList();
        int count = control.Attribute("getItemCount") != null ? Convert.ToInt32(Callback(gallery, "getItemCount")) : fixedItems.Count;
        output.WriteLine(gallery + ": " + count + " items");
        for (int i = 0; i < count; i++)
        {
            string id = control.Attribute("getItemID") != null ? (string)Callback(gallery, "getItemID", i) : fixedItems[i];
            object picture = control.Attribute("getItemImage") != null ? Callback(gallery, "getItemImage", i) : null;
            string screen = control.Attribute("getItemScreentip") != null ? (string)Callback(gallery, "getItemScreentip", i) : "";
            string super = control.Attribute("getItemSupertip") != null ? (string)Callback(gallery, "getItemSupertip", i) : "";
            output.WriteLine("  " + id + " | " + describe(picture) + " | " + screen + " | " + super);
        }
    }

    private object image(string id)
    {
        XElement control = Control(id);
        if (control.Attribute("getImage") != null) return Callback(id, "getImage");
        string name = (string)control.Attribute("image");
        return name == null ? null : Call((string)RibbonXml.Root.Attribute("loadImage"), name);
    }

    private static string describe(object picture)
    {
        Image img = picture as Image;
        return img == null ? "no image" : "image " + img.Width + "x" + img.Height;
    }

    private void press(string text)
    {
        Form form = Form.ActiveForm ?? Application.OpenForms.Cast<Form>().LastOrDefault();
        Control button = form == null ? null : all(form).FirstOrDefault(c => (c is ButtonBase || c is Label) && string.Equals(c.Text, text, StringComparison.OrdinalIgnoreCase));
        if (button == null) { output.WriteLine("no " + text + " on " + (form == null ? "no form" : form.Text)); return; }
        output.WriteLine("pressed " + text);
        if (button is Button) ((Button)button).PerformClick();
        else button.GetType().GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(button, new object[] { EventArgs.Empty });
    }

    private static IEnumerable<Control> all(Control parent)
    {
        foreach (Control c in parent.Controls)
        {
            yield return c;
            foreach (Control d in all(c)) yield return d;
        }
    }

    private void show()
    {
        Word.Document doc = App.ActiveDocument;
        output.WriteLine("document " + doc.FullName + " | template " + ((Word.Template)doc.AttachedTemplate).Name);
        int i = 0;
        foreach (Word.Paragraph p in doc.Paragraphs)
        {
            Word.Font f = p.Range.Font;
            string text = p.Range.Text.Replace("\r", "").Replace("\f", "<<break>>");
            output.WriteLine(string.Format("  {0} [{1}] {2} {3}{4}{5} spacing {6}{7} | {8}", ++i, p.Style, f.Name, f.Size, f.Bold != 0 ? " bold" : "", f.Italic != 0 ? " italic" : "",
                p.Format.LineSpacing, p.DropCap.Position != Word.WdDropPosition.wdDropNone ? " dropcap " + p.DropCap.FontName : "", text));
        }
        int s = 0;
        foreach (Word.Section section in doc.Sections)
        {
            Word.PageSetup ps = section.PageSetup;
            output.WriteLine(string.Format("  section {0}: page {1}x{2} in, margins L{3} R{4} T{5} B{6} in, gutter {7} pt, mirror {8}, odd/even {9}", ++s,
                ps.PageWidth / 72, ps.PageHeight / 72, ps.LeftMargin / 72, ps.RightMargin / 72, ps.TopMargin / 72, ps.BottomMargin / 72, ps.Gutter, ps.MirrorMargins, ps.OddAndEvenPagesHeaderFooter));
            foreach (Word.WdHeaderFooterIndex k in new[] { Word.WdHeaderFooterIndex.wdHeaderFooterPrimary, Word.WdHeaderFooterIndex.wdHeaderFooterEvenPages })
            {
                Word.HeaderFooter h = section.Headers[k], f = section.Footers[k];
                output.WriteLine(string.Format("    {0}: header '{1}'{2}, footer page numbers {3}{4}{5}", k, h.Range.Text.TrimEnd('\r'), h.LinkToPrevious ? " (linked)" : "",
                    f.PageNumbers.Count, f.PageNumbers.RestartNumberingAtSection ? " from " + f.PageNumbers.StartingNumber : "", f.LinkToPrevious ? " (linked)" : ""));
            }
        }
        foreach (DocumentProperty p in (DocumentProperties)doc.CustomDocumentProperties) output.WriteLine("  property " + p.Name + " = " + p.Value);
    }
}
