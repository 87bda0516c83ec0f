// Stand-in for a Word document: one in-memory text in which each paragraph ends with Chr(13)
// and a page or section break is Chr(12), with a style, font and format for each paragraph and
// a page setup and headers and footers for each section. No layout: a page ends only at a break.
namespace Microsoft.Office.Interop.Word
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Text;
    using Microsoft.Office.Core;

    public class ParaProps
    {
        public string Style = "Normal";
        public string FontName = "Calibri";
        public float Size = 11;
        public int Bold, Italic, Underline, Color;
        public WdColorIndex Highlight = WdColorIndex.wdAuto;
        public float LineSpacing = 12;
        public int Alignment;
        public WdDropPosition DropPosition = WdDropPosition.wdDropNone;
        public int LinesToDrop = 3;
        public string DropFont = "";
        public float DropDistance;
        public ParaProps Clone() { return (ParaProps)MemberwiseClone(); }
    }

    public class Document
    {
        internal readonly Application App;
        internal StringBuilder text = new StringBuilder("\r");
        internal List<ParaProps> paras = new List<ParaProps> { new ParaProps() };
        // One entry a Chr(12): true for a section break, false for a page break.
        internal List<bool> breaks = new List<bool>();
        internal List<Section> sections = new List<Section>();
        private readonly List<WeakReference> ranges = new List<WeakReference>();
        private string undoText;
        private List<ParaProps> undoParas;
        private List<bool> undoBreaks;
        private List<Section> undoSections;
        private Template template;

        internal Document(Application app)
        {
            App = app;
            sections.Add(new Section(this));
            Styles = new Styles();
            CustomDocumentProperties = new DocumentProperties();
            BuiltInDocumentProperties = new DocumentProperties();
            ActiveWindow = new Window();
            TablesOfContents = new TablesOfContents(this);
            Saved = true;
            FullName = "Document1";
            template = new Template("Normal.dotm");
            BuiltInDocumentProperties.set("Template", template.Name);
        }

        public Styles Styles { get; private set; }
        public object CustomDocumentProperties { get; private set; }
        public DocumentProperties BuiltInDocumentProperties { get; private set; }
        public Window ActiveWindow { get; private set; }
        public TablesOfContents TablesOfContents { get; private set; }
        public bool Saved { get; set; }
        public string FullName { get; set; }

        public Paragraphs Paragraphs { get { return Content.Paragraphs; } }
        public Sections Sections { get { return new Sections(this, 0, text.Length); } }
        public PageSetup PageSetup { get { return sections[0].PageSetup; } }
        public Range Content { get { return new Range(this, 0, text.Length); } }
        public Range Range(object Start = null, object End = null)
        {
            return new Range(this, Start == null ? 0 : Convert.ToInt32(Start), End == null ? text.Length : Convert.ToInt32(End));
        }

        public object AttachedTemplate
        {
            get { return template; }
            set
            {
                Template t = value as Template;
                template = t ?? Template.Load(value.ToString());
                BuiltInDocumentProperties.set("Template", template.Name);
            }
        }

        /// <summary>
        /// Copies the attached template's styles into the document. A paragraph takes the new
        /// style's value where it had its old style's; direct formatting stays.
        /// </summary>
        public void UpdateStyles()
        {
            foreach (Style style in template.StyleList)
            {
                Style old = Styles.find(style.NameLocal);
                Styles.put(style.Clone());
                if (old == null) continue;
                ParaProps was = old.props, now = style.props;
                foreach (ParaProps p in paras.Where(p => p.Style == style.NameLocal))
                {
                    if (p.FontName == was.FontName) p.FontName = now.FontName;
                    if (p.Size == was.Size) p.Size = now.Size;
                    if (p.Bold == was.Bold) p.Bold = now.Bold;
                    if (p.Italic == was.Italic) p.Italic = now.Italic;
                    if (p.Underline == was.Underline) p.Underline = now.Underline;
                    if (p.Color == was.Color) p.Color = now.Color;
                    if (p.LineSpacing == was.LineSpacing) p.LineSpacing = now.LineSpacing;
                    if (p.Alignment == was.Alignment) p.Alignment = now.Alignment;
                }
            }
        }

        internal void applyStyle(ParaProps p, string name)
        {
            Style style = Styles.find(name);
            if (style == null)
            {
                throw new System.Runtime.InteropServices.COMException("The requested style does not exist: " + name);
            }
            ParaProps from = style.props;
            p.Style = style.NameLocal;
            p.FontName = from.FontName; p.Size = from.Size; p.Bold = from.Bold; p.Italic = from.Italic; p.Underline = from.Underline;
            p.Color = from.Color; p.Highlight = WdColorIndex.wdAuto; p.LineSpacing = from.LineSpacing; p.Alignment = from.Alignment;
        }

        /// <summary>
        /// Does nothing here. Word checks the document and shows its spelling dialog when it finds
        /// errors.
        /// </summary>
        public void CheckSpelling() { }

        /// <summary>
        /// A document that has never been saved is written under its default name here, whereas
        /// Word opens the Save As dialog.
        /// </summary>
        public void Save()
        {
            App.raiseBeforeSave(this);
            Saved = true;
            DocumentFile.Write(this, FullName);
        }

        public void SaveAs2(object FileName)
        {
            FullName = Path.GetFullPath(FileName.ToString());
            Save();
        }

        /// <summary>
        /// SaveChanges is ignored and nothing is saved, whereas Word saves, discards or prompts
        /// according to it.
        /// </summary>
        public void Close(object SaveChanges = null)
        {
            App.close(this);
        }

        public int ComputeStatistics(WdStatistic Statistic)
        {
            // With no layout, pages are counted as breaks plus one. Every other statistic, words
            // and characters included, returns the paragraph count, unlike Word.
            if (Statistic == WdStatistic.wdStatisticPages)
            {
                return breaks.Count + 1;
            }
            return paras.Count;
        }

        /// <summary>
        /// Times is ignored here. Only the last edit made through replace can be undone, and only
        /// once, whereas Word undoes that many actions from its undo stack.
        /// </summary>
        public void Undo(object Times = null)
        {
            if (undoText != null)
            {
                text = new StringBuilder(undoText);
                paras = undoParas;
                breaks = undoBreaks;
                sections = undoSections;
                undoText = null;
            }
        }

        public void UndoClear()
        {
            undoText = null;
        }

        // --- the text model ---

        internal int paragraphIndexAt(int position)
        {
            int index = 0;
            for (int i = 0; i < position && i < text.Length; i++)
            {
                if (isMark(text[i])) index++;
            }
            return Math.Min(index, paras.Count - 1);
        }

        internal static bool isMark(char c) { return c == '\r' || c == '\f'; }

        internal int paragraphStart(int index)
        {
            int seen = 0;
            for (int i = 0; i < text.Length; i++)
            {
                if (seen == index) return i;
                if (isMark(text[i])) seen++;
            }
            return text.Length;
        }

        internal int paragraphEnd(int index)
        {
            int seen = 0;
            for (int i = 0; i < text.Length; i++)
            {
                if (isMark(text[i]))
                {
                    if (seen == index) return i + 1;
                    seen++;
                }
            }
            return text.Length;
        }

        internal int sectionIndexAt(int position)
        {
            int index = 0, b = 0;
            for (int i = 0; i < position && i < text.Length; i++)
            {
                if (text[i] == '\f')
                {
                    if (breaks[b]) index++;
                    b++;
                }
            }
            return Math.Min(index, sections.Count - 1);
        }

        internal int pageAt(int position)
        {
            int page = 1;
            for (int i = 0; i < position && i < text.Length; i++)
            {
                if (text[i] == '\f') page++;
            }
            return page;
        }

        internal void track(Range range)
        {
            ranges.RemoveAll(w => !w.IsAlive);
            ranges.Add(new WeakReference(range));
        }

        /// <summary>
        /// Replaces text[start, end) with inserted. Removed marks take their paragraphs and
        /// sections with them; inserted marks copy the paragraph they split, and an inserted
        /// Chr(12) is a section break when sectionBreak is set. Live ranges move with the text.
        /// </summary>
        internal void replace(int start, int end, string inserted, bool sectionBreak = false)
        {
            start = Math.Max(0, Math.Min(start, text.Length));
            end = Math.Max(start, Math.Min(end, text.Length));
            // The final paragraph mark stays, as in Word: nothing goes after it.
            if (end == text.Length && end > start) end--;
            if (start == text.Length) start = end = text.Length - 1;
            if (end <= start && inserted.Length == 0) return;
            undoText = text.ToString();
            undoParas = paras.Select(p => p.Clone()).ToList();
            undoBreaks = new List<bool>(breaks);
            undoSections = new List<Section>(sections);

            int pi = paragraphIndexAt(start);
            int fi = 0;
            for (int i = 0; i < start; i++) if (text[i] == '\f') fi++;
            int si = sectionIndexAt(start);
            int removedMarks = 0;
            for (int i = start; i < end; i++)
            {
                if (isMark(text[i])) removedMarks++;
                if (text[i] == '\f')
                {
                    if (breaks[fi])
                    {
                        sections.RemoveAt(si);
                    }
                    breaks.RemoveAt(fi);
                }
            }
            // Joined paragraphs keep the first one's properties, as in Word; marks that the edit
            // puts back give the following paragraphs those of the paragraphs it joined, in order.
            List<ParaProps> removed = paras.GetRange(pi + 1, removedMarks);
            paras.RemoveRange(pi + 1, removedMarks);
            text.Remove(start, end - start);

            int insertIndex = pi;
            foreach (char c in inserted)
            {
                if (isMark(c))
                {
                    int k = insertIndex - pi;
                    paras.Insert(insertIndex + 1, k < removed.Count ? removed[k] : paras[pi].Clone());
                    insertIndex++;
                }
                if (c == '\f')
                {
                    breaks.Insert(fi, sectionBreak);
                    if (sectionBreak)
                    {
                        sections.Insert(si, sections[si].Clone());
                        si++;
                    }
                    fi++;
                }
            }
            text.Insert(start, inserted);

            int delta = inserted.Length - (end - start);
            foreach (WeakReference w in ranges)
            {
                Range r = w.Target as Range;
                if (r == null) continue;
                r.start = move(r.start, start, end, delta);
                r.end = Math.Max(r.start, move(r.end, start, end, delta));
            }
            Saved = false;
            App.Modified = true;
        }

        private static int move(int position, int start, int end, int delta)
        {
            if (position <= start) return position;
            if (position >= end) return position + delta;
            return start;
        }

        internal IEnumerable<ParaProps> parasIn(int start, int end)
        {
            int first = paragraphIndexAt(start);
            int last = end > start ? paragraphIndexAt(end - 1) : first;
            for (int i = first; i <= last; i++) yield return paras[i];
        }
    }

    /// <summary>The document window: only its thumbnails switch.</summary>
    public class Window
    {
        public bool Thumbnails { get; set; }
    }
}
