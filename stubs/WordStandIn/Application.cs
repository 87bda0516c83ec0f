// Stand-in for Word's Application, Documents, templates and the plain text files that this
// stand-in reads and writes in place of .docx and .dotx files (the README gives both forms).
namespace Microsoft.Office.Interop.Word
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text;

    public delegate void ApplicationEvents4_DocumentChangeEventHandler();
    public delegate void ApplicationEvents4_WindowSelectionChangeEventHandler(Selection Sel);
    public delegate void ApplicationEvents4_DocumentBeforeSaveEventHandler(Document Doc, ref bool SaveAsUI, ref bool Cancel);

    public class Application
    {
        private Document active;
        private Selection selection;

        public Application()
        {
            Documents = new Documents(this);
            UndoRecord = new UndoRecord();
            ScreenUpdating = true;
        }

        public event ApplicationEvents4_DocumentChangeEventHandler DocumentChange;
        public event ApplicationEvents4_WindowSelectionChangeEventHandler WindowSelectionChange;
        public event ApplicationEvents4_DocumentBeforeSaveEventHandler DocumentBeforeSave;

        public Documents Documents { get; private set; }
        public UndoRecord UndoRecord { get; private set; }
        public bool ScreenUpdating { get; set; }
        internal bool Modified { get; set; }

        /// <summary>Throws as Word does when no document is open.</summary>
        public Document ActiveDocument
        {
            get
            {
                if (active == null) throw new System.Runtime.InteropServices.COMException("This command is not available because no document is open.");
                return active;
            }
        }

        public Selection Selection { get { return active == null ? null : selection; } }

        public float InchesToPoints(float Inches) { return Inches * 72; }
        public float LinesToPoints(float Lines) { return Lines * 12; }

        /// <summary>
        /// SaveChanges is ignored here. The documents are dropped without being saved and without
        /// closing events, whereas Word saves, discards or prompts as SaveChanges says.
        /// </summary>
        public void Quit(object SaveChanges = null) { Documents.closeAll(); }

        internal void activate(Document doc)
        {
            active = doc;
            selection = doc == null ? null : new Selection(doc);
            if (DocumentChange != null) DocumentChange();
        }

        internal void close(Document doc)
        {
            Documents.remove(doc);
            activate(Documents.Count > 0 ? Documents[Documents.Count] : null);
        }

        internal void raiseSelectionChange(Selection sel)
        {
            if (WindowSelectionChange != null) WindowSelectionChange(sel);
        }

        internal void raiseBeforeSave(Document doc)
        {
            bool saveAsUI = false, cancel = false;
            // Whatever the handlers put in SaveAsUI and Cancel is discarded. Setting Cancel
            // therefore does not stop the save here, whereas Word cancels it.
            if (DocumentBeforeSave != null) DocumentBeforeSave(doc, ref saveAsUI, ref cancel);
        }
    }

    public class Documents : IEnumerable
    {
        private readonly Application app;
        private readonly List<Document> list = new List<Document>();
        internal Documents(Application app) { this.app = app; }
        public int Count { get { return list.Count; } }
        public Document this[int Index] { get { return list[Index - 1]; } }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }

        /// <summary>
        /// Template is ignored here, whereas Word bases the new document on the template it names.
        /// </summary>
        public Document Add(object Template = null)
        {
            Document doc = new Document(app) { FullName = "Document" + (list.Count + 1) };
            list.Add(doc);
            app.activate(doc);
            return doc;
        }

        public Document Open(object FileName)
        {
            Document doc = new Document(app);
            DocumentFile.Read(doc, Path.GetFullPath(FileName.ToString()));
            doc.UndoClear();
            doc.Saved = true;
            list.Add(doc);
            app.activate(doc);
            return doc;
        }

        internal void remove(Document doc) { list.Remove(doc); }
        internal void closeAll() { list.Clear(); }
    }

    public class BuildingBlock
    {
        internal readonly List<string[]> paragraphs = new List<string[]>();
        internal BuildingBlock(string name) { Name = name; }
        public string Name { get; private set; }

        /// <summary>Puts the block's paragraphs, with their styles, at the range.</summary>
        public Range Insert(Range Where, object RichText = null)
        {
            Document doc = Where.doc;
            int at = Where.start;
            string text = string.Concat(paragraphs.Select(p => p[1] + "\r"));
            doc.replace(Where.start, Where.end, text);
            int pi = doc.paragraphIndexAt(at);
            for (int i = 0; i < paragraphs.Count; i++) doc.applyStyle(doc.paras[pi + i], paragraphs[i][0]);
            return new Range(doc, at, at + text.Length);
        }
    }

    public class BuildingBlockEntries
    {
        internal readonly List<BuildingBlock> list = new List<BuildingBlock>();
        public int Count { get { return list.Count; } }
        public BuildingBlock Item(object Index)
        {
            // An integer out of range throws the list's ArgumentOutOfRangeException here, rather
            // than the COMException Word raises for a missing member.
            BuildingBlock block = Index is int ? list[(int)Index - 1] : list.FirstOrDefault(b => b.Name == Index.ToString());
            if (block == null) throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist.");
            return block;
        }
    }

    /// <summary>
    /// A template file, one entry a line: "style|Name|Font|Size|Bold|Italic|Alignment|LineSpacing|OutlineLevel",
    /// "block|Name", then its paragraphs as "para|Style|Text".
    /// </summary>
    public class Template
    {
        internal readonly List<Style> StyleList = new List<Style>();
        internal Template(string fullName) { FullName = fullName; BuildingBlockEntries = new BuildingBlockEntries(); }
        public string FullName { get; private set; }
        public string Name { get { return Path.GetFileName(FullName); } }
        public BuildingBlockEntries BuildingBlockEntries { get; private set; }
        public override string ToString() { return Name; }

        internal static Template Load(string path)
        {
            Template t = new Template(path);
            BuildingBlock block = null;
            foreach (string line in File.ReadAllLines(path))
            {
                string[] f = line.Split('|');
                if (f[0] == "style")
                {
                    Style s = new Style(f[1]);
                    System.Globalization.CultureInfo inv = System.Globalization.CultureInfo.InvariantCulture;
                    s.props.FontName = f[2];
                    s.props.Size = float.Parse(f[3], inv);
                    s.props.Bold = int.Parse(f[4]);
                    s.props.Italic = int.Parse(f[5]);
                    s.props.Alignment = int.Parse(f[6]);
                    s.props.LineSpacing = float.Parse(f[7], inv);
                    s.OutlineLevel = int.Parse(f[8]);
                    t.StyleList.Add(s);
                }
                else if (f[0] == "block")
                {
                    t.BuildingBlockEntries.list.Add(block = new BuildingBlock(f[1]));
                }
                else if (f[0] == "para" && block != null)
                {
                    block.paragraphs.Add(new[] { f[1], f.Length > 2 ? f[2] : "" });
                }
            }
            return t;
        }
    }

    /// <summary>
    /// A document file, one paragraph a line: "Style|Size|Text", or plain text for a Normal
    /// paragraph; "<<section>>" and "<<page>>" are breaks; "template|PATH" attaches a template
    /// and "property|Name|Value" sets a custom property.
    /// </summary>
    public static class DocumentFile
    {
        public static void Read(Document doc, string path)
        {
            doc.FullName = path;
            List<string[]> lines = new List<string[]>();
            foreach (string line in File.ReadAllLines(path))
            {
                string[] f = line.Split('|');
                if (f[0] == "template" && f.Length == 2) { doc.AttachedTemplate = Path.Combine(Path.GetDirectoryName(path), f[1]); doc.UpdateStyles(); }
                else if (f[0] == "property" && f.Length == 3) ((Microsoft.Office.Core.DocumentProperties)doc.CustomDocumentProperties).Add(f[1], false, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, f[2]);
                else lines.Add(f.Length >= 3 ? new[] { f[0], f[1], string.Join("|", f.Skip(2)) } : new[] { null, null, line });
            }
            if (lines.Count == 0) return;
            StringBuilder text = new StringBuilder();
            doc.paras.Clear();
            foreach (string[] l in lines)
            {
                ParaProps p = new ParaProps();
                if (l[2] == "<<section>>" || l[2] == "<<page>>")
                {
                    text.Append('\f');
                    doc.breaks.Add(l[2] == "<<section>>");
                    if (l[2] == "<<section>>") doc.sections.Add(new Section(doc));
                }
                else
                {
                    text.Append(l[2]).Append('\r');
                    if (l[0] != null && doc.Styles.find(l[0]) != null) doc.applyStyle(p, l[0]);
                    if (!string.IsNullOrEmpty(l[1])) p.Size = float.Parse(l[1], System.Globalization.CultureInfo.InvariantCulture);
                }
                doc.paras.Add(p);
            }
            // A document ends with a paragraph mark.
            if (text[text.Length - 1] == '\f') { text.Append('\r'); doc.paras.Add(new ParaProps()); }
            doc.text = text;
        }

        public static void Write(Document doc, string path)
        {
            StringBuilder sb = new StringBuilder();
            Template t = (Template)doc.AttachedTemplate;
            if (File.Exists(t.FullName)) sb.Append("template|").Append(t.FullName).Append('\n');
            foreach (KeyValuePair<string, object> p in ((Microsoft.Office.Core.DocumentProperties)doc.CustomDocumentProperties).values) sb.Append("property|").Append(p.Key).Append('|').Append(p.Value).Append('\n');
            int b = 0;
            for (int i = 0; i < doc.paras.Count; i++)
            {
                int s = doc.paragraphStart(i), e = doc.paragraphEnd(i);
                string text = doc.text.ToString(s, e - s);
                if (text == "\f") { sb.Append(doc.breaks[b++] ? "<<section>>" : "<<page>>").Append('\n'); continue; }
                if (text.EndsWith("\f")) b++;
                sb.Append(doc.paras[i].Style).Append('|').Append(doc.paras[i].Size.ToString(System.Globalization.CultureInfo.InvariantCulture)).Append('|').Append(text.TrimEnd('\r', '\f')).Append('\n');
            }
            File.WriteAllText(path, sb.ToString());
        }
    }
}
