// Stand-in for Word's styles, sections, page setup, headers and footers, tables of contents,
// templates with building blocks, and undo records.
namespace Microsoft.Office.Interop.Word
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;

    /// <summary>A paragraph style: its font and format are one set of paragraph properties.</summary>
    public class Style
    {
        internal ParaProps props = new ParaProps();
        public Style(string name) { NameLocal = name; OutlineLevel = 10; }
        public string NameLocal { get; set; }
        public Font Font { get { return new Font(props); } }
        public ParagraphFormat ParagraphFormat { get { return new ParagraphFormat(props); } }
        /// <summary>1 to 9 for headings that a table of contents lists; 10 for body text.</summary>
        public int OutlineLevel { get; set; }
        public override string ToString() { return NameLocal; }
        internal Style Clone() { return new Style(NameLocal) { OutlineLevel = OutlineLevel, props = props.Clone() }; }
    }

    public class Styles : IEnumerable
    {
        /// <summary>
        /// A new list holds only Normal in this stub, so looking up a style such as "Heading 1"
        /// throws until it is put here, while a Word document already holds its built-in styles.
        /// </summary>
        private readonly List<Style> list = new List<Style> { new Style("Normal") };
        internal Style find(string name) { return list.FirstOrDefault(s => string.Equals(s.NameLocal, name, StringComparison.OrdinalIgnoreCase)); }
        internal void put(Style style) { list.RemoveAll(s => s.NameLocal == style.NameLocal); list.Add(style); }
        public int Count { get { return list.Count; } }
        public Style this[object Index]
        {
            get
            {
                Style s = Index is int ? list[(int)Index - 1] : find(Index.ToString());
                if (s == null) throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist.");
                return s;
            }
        }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    public class Section
    {
        private readonly Document doc;
        internal Section(Document doc) { this.doc = doc; PageSetup = new PageSetup(new List<Section> { this }); }
        internal PageSetupValues values = new PageSetupValues();
        private HeadersFooters headers, footers;
        public PageSetup PageSetup { get; private set; }
        public HeadersFooters Headers { get { return headers ?? (headers = new HeadersFooters(doc)); } }
        public HeadersFooters Footers { get { return footers ?? (footers = new HeadersFooters(doc)); } }
        public Range Range
        {
            get
            {
                int index = doc.sections.IndexOf(this), seen = 0, b = 0, s = 0;
                for (int i = 0; i < doc.text.Length; i++)
                {
                    if (doc.text[i] != '\f') continue;
                    if (doc.breaks[b++]) { seen++; if (seen == index) s = i + 1; if (seen == index + 1) return new Range(doc, s, i + 1); }
                }
                return new Range(doc, s, doc.text.Length);
            }
        }
        internal Section Clone()
        {
            Section s = new Section(doc);
            s.values = values.Clone();
            return s;
        }
    }

    public class Sections : IEnumerable
    {
        private readonly List<Section> list;
        internal Sections(Document doc, int start, int end)
        {
            int first = doc.sectionIndexAt(start), last = doc.sectionIndexAt(Math.Max(start, end - 1));
            list = doc.sections.GetRange(first, last - first + 1);
        }
        public int Count { get { return list.Count; } }
        public Section this[int Index] { get { return list[Index - 1]; } }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    internal class PageSetupValues
    {
        public float PageWidth = 612, PageHeight = 792, LeftMargin = 72, RightMargin = 72, TopMargin = 72, BottomMargin = 72;
        public float HeaderDistance = 36, FooterDistance = 36, Gutter;
        public bool MirrorMargins;
        public int OddAndEvenPagesHeaderFooter;
        public PageSetupValues Clone() { return (PageSetupValues)MemberwiseClone(); }
    }

    /// <summary>Reads the first section's values and sets those of every section it covers.</summary>
    public class PageSetup
    {
        private readonly List<Section> sections;
        internal PageSetup(List<Section> sections) { this.sections = sections; }
        private PageSetupValues first { get { return sections[0].values; } }
        private void all(Action<PageSetupValues> set) { foreach (Section s in sections) set(s.values); }
        public float PageWidth { get { return first.PageWidth; } set { all(v => v.PageWidth = value); } }
        public float PageHeight { get { return first.PageHeight; } set { all(v => v.PageHeight = value); } }
        public float LeftMargin { get { return first.LeftMargin; } set { all(v => v.LeftMargin = value); } }
        public float RightMargin { get { return first.RightMargin; } set { all(v => v.RightMargin = value); } }
        public float TopMargin { get { return first.TopMargin; } set { all(v => v.TopMargin = value); } }
        public float BottomMargin { get { return first.BottomMargin; } set { all(v => v.BottomMargin = value); } }
        public float HeaderDistance { get { return first.HeaderDistance; } set { all(v => v.HeaderDistance = value); } }
        public float FooterDistance { get { return first.FooterDistance; } set { all(v => v.FooterDistance = value); } }
        public float Gutter { get { return first.Gutter; } set { all(v => v.Gutter = value); } }
        public bool MirrorMargins { get { return first.MirrorMargins; } set { all(v => v.MirrorMargins = value); } }
        public int OddAndEvenPagesHeaderFooter { get { return first.OddAndEvenPagesHeaderFooter; } set { all(v => v.OddAndEvenPagesHeaderFooter = value); } }
    }

    public class HeadersFooters
    {
        private readonly Dictionary<WdHeaderFooterIndex, HeaderFooter> items = new Dictionary<WdHeaderFooterIndex, HeaderFooter>();
        private readonly Document doc;
        internal HeadersFooters(Document doc) { this.doc = doc; }
        public HeaderFooter this[WdHeaderFooterIndex Index]
        {
            get
            {
                HeaderFooter item;
                if (!items.TryGetValue(Index, out item)) items[Index] = item = new HeaderFooter(doc.App);
                return item;
            }
        }
    }

    /// <summary>A header or footer: its own small text, with page numbers.</summary>
    public class HeaderFooter
    {
        private readonly Document text;
        internal HeaderFooter(Application app) { text = new Document(app); PageNumbers = new PageNumbers(); LinkToPrevious = true; }
        public Range Range { get { return text.Content; } }
        public bool LinkToPrevious { get; set; }
        public PageNumbers PageNumbers { get; private set; }
    }

    public class PageNumbers
    {
        public bool RestartNumberingAtSection { get; set; }
        public int StartingNumber { get; set; }
        public WdPageNumberStyle NumberStyle { get; set; }
        public int Count { get; private set; }
        /// <summary>
        /// Add only counts calls in this stub: no page number goes into the header or footer text,
        /// while Word adds a page number field there.
        /// </summary>
        public void Add(object PageNumberAlignment = null, object FirstPage = null) { Count++; }
    }

    public class TableOfContents
    {
        private readonly Document doc;
        private readonly int paragraphIndex;
        internal TableOfContents(Document doc, int paragraphIndex) { this.doc = doc; this.paragraphIndex = paragraphIndex; }
        public string Entries { get; private set; }

        /// <summary>Lists the text of each paragraph whose style has an outline level, with its page.</summary>
        public void Update()
        {
            // Update fills only Entries and leaves the document's text as it is, while Word writes
            // the table's entries into the document at its range.
            Entries = string.Join("\n", doc.Paragraphs.Cast<Paragraph>().Where(p => p.OutlineLevel < 10).Select(p => p.Range.Text.Trim() + "\t" + p.Range.Information(WdInformation.wdActiveEndPageNumber)));
        }
    }

    public class TablesOfContents : IEnumerable
    {
        private readonly List<TableOfContents> list = new List<TableOfContents>();
        private readonly Document doc;
        internal TablesOfContents(Document doc) { this.doc = doc; }
        public TableOfContents Add(Range Range) { TableOfContents toc = new TableOfContents(doc, doc.paragraphIndexAt(Range.Start)); list.Add(toc); toc.Update(); return toc; }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>Custom undo records group nothing here: Undo undoes the last change only.</summary>
    public class UndoRecord
    {
        public void StartCustomRecord(string Name = "") { }
        public void EndCustomRecord() { }
    }
}
