// Stand-in for Word's Range, Selection, Paragraph(s), Characters, Font, ParagraphFormat and
// DropCap: start/end offsets into the document's text.
namespace Microsoft.Office.Interop.Word
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text.RegularExpressions;

    public class Range
    {
        internal readonly Document doc;
        internal int start, end;

        internal Range(Document doc, int start, int end)
        {
            this.doc = doc;
            this.start = start;
            this.end = end;
            doc.track(this);
        }

        public int Start { get { return start; } set { start = value; } }
        public int End { get { return end; } set { end = value; } }
        public Document Document { get { return doc; } }

        public virtual string Text
        {
            get { return doc.text.ToString(start, Math.Min(end, doc.text.Length) - start); }
            set { doc.replace(start, end, value); end = start + value.Length; }
        }

        public Paragraphs Paragraphs { get { return new Paragraphs(doc, start, end); } }
        public Characters Characters { get { return new Characters(doc, start, end); } }
        public Sections Sections { get { return new Sections(doc, start, end); } }
        public Font Font { get { return new Font(doc, start, end); } }
        public ParagraphFormat ParagraphFormat { get { return new ParagraphFormat(doc, start, end); } }
        public Find Find { get { return new Find(this); } }

        public int Bold { get { return Font.Bold; } set { Font.Bold = value; } }
        public int Italic { get { return Font.Italic; } set { Font.Italic = value; } }
        public int Underline { get { return Font.Underline; } set { Font.Underline = value; } }
        public WdColorIndex HighlightColorIndex
        {
            get { List<WdColorIndex> v = doc.parasIn(start, end).Select(p => p.Highlight).Distinct().ToList(); return v.Count == 1 ? v[0] : (WdColorIndex)Font.Undefined; }
            set { foreach (ParaProps p in doc.parasIn(start, end)) p.Highlight = value; }
        }

        /// <summary>The style of the first paragraph; setting it styles every paragraph covered.</summary>
        public object Style
        {
            get { return doc.Styles.find(doc.paras[doc.paragraphIndexAt(start)].Style); }
            set
            {
                string name = value is Style ? ((Style)value).NameLocal : value.ToString();
                foreach (ParaProps p in doc.parasIn(start, end)) doc.applyStyle(p, name);
            }
        }

        /// <summary>Sets every section the range covers; reads the first one's.</summary>
        public PageSetup PageSetup
        {
            get
            {
                int first = doc.sectionIndexAt(start), last = doc.sectionIndexAt(Math.Max(start, end - 1));
                return new PageSetup(doc.sections.GetRange(first, last - first + 1));
            }
        }

        public object Information(WdInformation Type)
        {
            switch (Type)
            {
                case WdInformation.wdActiveEndPageNumber: return doc.pageAt(Math.Max(start, end - 1));
                case WdInformation.wdActiveEndSectionNumber: return doc.sectionIndexAt(Math.Max(start, end - 1)) + 1;
                // Every other information type gives false in this stub, including wdWithInTable;
                // Word returns the real value for each type it supports, such as whether the range
                // lies in a table.
                default: return false;
            }
        }

        public void Delete()
        {
            if (end == start && start < doc.text.Length) end = start + 1;
            doc.replace(start, end, "");
            end = start;
        }

        public void InsertBefore(string Text)
        {
            int oldStart = start;
            doc.replace(start, start, Text);
            start = oldStart;
        }

        public void InsertAfter(string Text)
        {
            int oldStart = start, oldEnd = end;
            doc.replace(end, end, Text);
            start = oldStart;
            end = oldEnd + Text.Length;
        }

        public void InsertBreak(object Type = null)
        {
            WdBreakType kind = Type == null ? WdBreakType.wdPageBreak : (WdBreakType)Convert.ToInt32(Type);
            int at = start;
            doc.replace(start, end, "\f", kind == WdBreakType.wdSectionBreakNextPage);
            start = end = at + 1;
        }

        public void Collapse(object Direction = null)
        {
            if (Direction != null && Convert.ToInt32(Direction) == (int)WdCollapseDirection.wdCollapseEnd) start = end;
            else end = start;
        }

        public void Select()
        {
            doc.App.Selection.setRange(start, end);
        }

        /// <summary>
        /// Unit and Count are ignored here, so the result is always the single character before the
        /// range, while Word steps back by the given unit and count.
        /// </summary>
        public Range Previous(object Unit = null, object Count = null)
        {
            if (start <= 0) return null;
            return new Range(doc, start - 1, start);
        }

        public Range Next(object Unit = null, object Count = null)
        {
            if (end >= doc.text.Length) return null;
            return new Range(doc, end, end + 1);
        }

        /// <summary>
        /// All arguments are ignored in this stub: the result is always an empty range at the start
        /// of the document, while Word goes to the page, section or other item named.
        /// </summary>
        public Range GoTo(object What = null, object Which = null, object Count = null, object Name = null)
        {
            return new Range(doc, 0, 0);
        }
    }

    public class Selection : Range
    {
        internal Selection(Document doc) : base(doc, 0, 0) { }

        internal void setRange(int s, int e)
        {
            start = s;
            end = e;
            doc.App.raiseSelectionChange(this);
        }

        public Range Range { get { return new Range(doc, start, end); } }
        public WdSelectionType Type { get { return start == end ? WdSelectionType.wdSelectionIP : WdSelectionType.wdSelectionNormal; } }

        public void TypeParagraph()
        {
            doc.replace(start, end, "\r");
            start = end = start + 1;
        }

        /// <summary>
        /// TypeText is private in this stub, so callers can't reach it, unlike Word's public
        /// Selection.TypeText.
        /// </summary>
        private void TypeText(string Text)
        {
            doc.replace(start, end, Text);
            start = end = start + Text.Length;
        }

        /// <summary>
        /// Font, Unicode and Bias are ignored: the number is cast straight to a char and typed in
        /// the current font, while Word can insert the symbol in the font given.
        /// </summary>
        public void InsertSymbol(int CharacterNumber, object Font = null, object Unicode = null, object Bias = null)
        {
            TypeText(((char)CharacterNumber).ToString());
        }

        /// <summary>
        /// Unit and Extend are ignored in this stub: both methods always move by paragraphs and
        /// collapse the selection, where Word's default unit is the line. They also return the
        /// requested count even when the move is clamped at the first or last paragraph, while Word
        /// returns the number of units actually moved.
        /// </summary>
        public int MoveUp(object Unit = null, object Count = null, object Extend = null) { return move(-(Count == null ? 1 : Convert.ToInt32(Count))); }
        public int MoveDown(object Unit = null, object Count = null, object Extend = null) { return move(Count == null ? 1 : Convert.ToInt32(Count)); }

        private int move(int count)
        {
            int pi = doc.paragraphIndexAt(start) + count;
            pi = Math.Max(0, Math.Min(pi, doc.paras.Count - 1));
            start = end = doc.paragraphStart(pi);
            return count;
        }

        public void ClearFormatting()
        {
            foreach (ParaProps p in doc.parasIn(start, end)) doc.applyStyle(p, "Normal");
        }
    }

    public class Paragraph
    {
        private readonly Document doc;
        private readonly Range range;

        internal Paragraph(Document doc, int index)
        {
            this.doc = doc;
            range = new Range(doc, doc.paragraphStart(index), doc.paragraphEnd(index));
        }

        private ParaProps props { get { return doc.paras[doc.paragraphIndexAt(range.start)]; } }
        public Range Range { get { return range; } }
        public object Style { get { return range.Style; } set { range.Style = value; } }
        public ParagraphFormat Format { get { return range.ParagraphFormat; } }
        public DropCap DropCap { get { return new DropCap(props); } }
        public int OutlineLevel { get { Style s = doc.Styles.find(props.Style); return s == null ? 10 : s.OutlineLevel; } }
    }

    public class Paragraphs : IEnumerable
    {
        private readonly Document doc;
        private readonly int first, last;

        internal Paragraphs(Document doc, int start, int end)
        {
            this.doc = doc;
            first = doc.paragraphIndexAt(start);
            last = end > start ? doc.paragraphIndexAt(end - 1) : first;
        }

        public int Count { get { return last - first + 1; } }
        public Paragraph this[int Index] { get { if (Index < 1 || Index > Count) throw new System.Runtime.InteropServices.COMException("The requested member of the collection does not exist."); return new Paragraph(doc, first + Index - 1); } }
        public ParagraphFormat Format { get { return new ParagraphFormat(doc, doc.paragraphStart(first), doc.paragraphEnd(last)); } }

        public IEnumerator GetEnumerator()
        {
            for (int i = 1; i <= Count; i++) yield return this[i];
        }
    }

    public class Characters : IEnumerable
    {
        private readonly Document doc;
        private readonly int start, end;

        internal Characters(Document doc, int start, int end)
        {
            this.doc = doc;
            this.start = start;
            this.end = Math.Max(end, Math.Min(start + 1, doc.text.Length));
        }

        public int Count { get { return end - start; } }
        public Range this[int Index] { get { return new Range(doc, start + Index - 1, start + Index); } }
        public Range First { get { return Count > 0 ? this[1] : null; } }

        public IEnumerator GetEnumerator()
        {
            for (int i = 1; i <= Count; i++) yield return this[i];
        }
    }

    /// <summary>Font of the paragraphs a range covers; a mixed value reads as 9999999 (or "" for the name).</summary>
    public class Font
    {
        internal const int Undefined = 9999999;
        private readonly Func<IEnumerable<ParaProps>> parts;

        internal Font(Document doc, int start, int end) { parts = () => doc.parasIn(start, end); }
        internal Font(ParaProps props) { parts = () => new[] { props }; }

        private T get<T>(Func<ParaProps, T> read, T mixed)
        {
            List<T> values = parts().Select(read).Distinct().ToList();
            return values.Count == 1 ? values[0] : mixed;
        }

        private void set(Action<ParaProps> write)
        {
            foreach (ParaProps p in parts()) write(p);
        }

        public string Name { get { return get(p => p.FontName, ""); } set { set(p => p.FontName = value); } }
        public float Size { get { return get(p => p.Size, Undefined); } set { set(p => p.Size = value); } }
        public int Bold { get { return get(p => p.Bold, Undefined); } set { set(p => p.Bold = value); } }
        public int Italic { get { return get(p => p.Italic, Undefined); } set { set(p => p.Italic = value); } }
        public int Underline { get { return get(p => p.Underline, Undefined); } set { set(p => p.Underline = value); } }
        public ColorFormat TextColor
        {
            get
            {
                List<int> colors = parts().Select(p => p.Color).Distinct().ToList();
                if (colors.Count != 1) throw new NotImplementedException("The range holds several colours.");
                return new ColorFormat(colors[0]);
            }
        }

        // Word's list of font sizes that Grow and Shrink step through.
        private static readonly float[] SIZES = { 8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 36, 48, 72 };

        public void Grow() { set(p => p.Size = SIZES.FirstOrDefault(s => s > p.Size) > 0 ? SIZES.First(s => s > p.Size) : p.Size + 10); }
        public void Shrink() { set(p => p.Size = SIZES.LastOrDefault(s => s < p.Size) > 0 ? SIZES.Last(s => s < p.Size) : Math.Max(1, p.Size - 1)); }
    }

    public class ColorFormat
    {
        internal ColorFormat(int rgb) { RGB = rgb; }
        public int RGB { get; set; }
    }

    public class ParagraphFormat
    {
        private readonly Func<IEnumerable<ParaProps>> parts;

        internal ParagraphFormat(Document doc, int start, int end) { parts = () => doc.parasIn(start, end); }
        internal ParagraphFormat(ParaProps props) { parts = () => new[] { props }; }

        public float LineSpacing
        {
            get { List<float> v = parts().Select(p => p.LineSpacing).Distinct().ToList(); return v.Count == 1 ? v[0] : Font.Undefined; }
            set { foreach (ParaProps p in parts()) p.LineSpacing = value; }
        }

        public int Alignment
        {
            get { List<int> v = parts().Select(p => p.Alignment).Distinct().ToList(); return v.Count == 1 ? v[0] : Font.Undefined; }
            set { foreach (ParaProps p in parts()) p.Alignment = value; }
        }
    }

    public class DropCap
    {
        private readonly ParaProps props;
        internal DropCap(ParaProps props) { this.props = props; }
        public WdDropPosition Position { get { return props.DropPosition; } set { props.DropPosition = value; } }
        public int LinesToDrop { get { return props.LinesToDrop; } set { props.LinesToDrop = value; } }
        public string FontName { get { return props.DropFont; } set { props.DropFont = value; } }
        public float DistanceFromText { get { return props.DropDistance; } set { props.DropDistance = value; } }
        public void Enable() { if (props.DropPosition == WdDropPosition.wdDropNone) props.DropPosition = WdDropPosition.wdDropNormal; }
    }

    /// <summary>Find and replace over the range's text; wildcard patterns become regular expressions.</summary>
    public class Find
    {
        private readonly Range range;
        internal Find(Range range) { this.range = range; Replacement = new Replacement(); }

        public string Text { get; set; }
        public Replacement Replacement { get; private set; }
        public bool MatchWildcards { get; set; }
        public bool Forward { get; set; }
        public WdFindWrap Wrap { get; set; }
        public bool Format { get; set; }

        public void ClearFormatting() { }

        /// <summary>
        /// MatchCase, MatchWholeWord, MatchSoundsLike, MatchAllWordForms, Forward, Wrap and Format
        /// are ignored in this stub: the search always matches case and runs forward inside the
        /// range's text only. Word, by contrast, ignores case unless MatchCase is set.
        /// </summary>
        public bool Execute(object FindText = null, object MatchCase = null, object MatchWholeWord = null, object MatchWildcards = null,
            object MatchSoundsLike = null, object MatchAllWordForms = null, object Forward = null, object Wrap = null, object Format = null,
            object ReplaceWith = null, object Replace = null)
        {
            if (FindText != null) Text = FindText.ToString();
            if (MatchWildcards != null) this.MatchWildcards = Convert.ToBoolean(MatchWildcards);
            if (ReplaceWith != null) Replacement.Text = ReplaceWith.ToString();
            if (string.IsNullOrEmpty(Text)) return false;
            string pattern = this.MatchWildcards ? wildcardToRegex(Text) : Regex.Escape(wordCodes(Text));
            Regex regex = new Regex(pattern);
            List<Match> matches = regex.Matches(range.Text).Cast<Match>().Where(m => m.Length > 0).ToList();
            if (Replace == null || Convert.ToInt32(Replace) == (int)WdReplace.wdReplaceNone)
            {
                if (matches.Count == 0) return false;
                int s = range.start;
                range.start = s + matches[0].Index;
                range.end = range.start + matches[0].Length;
                return true;
            }
            if (Convert.ToInt32(Replace) == (int)WdReplace.wdReplaceOne) matches = matches.Take(1).ToList();
            string replacement = wordCodes(Replacement.Text ?? "");
            // From the last match back, so that the earlier offsets stay right.
            int origin = range.start, end = range.end;
            for (int i = matches.Count - 1; i >= 0; i--)
            {
                string with = expand(matches[i], replacement);
                range.doc.replace(origin + matches[i].Index, origin + matches[i].Index + matches[i].Length, with);
                end += with.Length - matches[i].Length;
            }
            range.start = origin;
            range.end = end;
            return matches.Count > 0;
        }

        private static string expand(Match m, string replacement)
        {
            return Regex.Replace(replacement, @"\\(\d)", g => m.Groups[int.Parse(g.Groups[1].Value)].Value);
        }

        /// <summary>Word's ^p (paragraph mark), ^m (page break), ^t and ^w (white space) codes.</summary>
        private static string wordCodes(string text)
        {
            // Other codes, such as ^w, pass through as literal text in this stub, while in Word ^w
            // matches any run of white space.
            return text.Replace("^p", "\r").Replace("^13", "\r").Replace("^m", "\f").Replace("^12", "\f").Replace("^t", "\t").Replace("^s", "\u00a0");
        }

        /// <summary>Translates a Word wildcard pattern to a regular expression.</summary>
        internal static string wildcardToRegex(string pattern)
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            for (int i = 0; i < pattern.Length; i++)
            {
                char c = pattern[i];
                if (c == '\\' && i + 1 < pattern.Length) { sb.Append(Regex.Escape(pattern[++i].ToString())); }
                else if (c == '^' && i + 1 < pattern.Length && char.IsDigit(pattern[i + 1]))
                {
                    int j = i + 1; while (j < pattern.Length && char.IsDigit(pattern[j])) j++;
                    sb.Append(Regex.Escape(((char)int.Parse(pattern.Substring(i + 1, j - i - 1))).ToString())); i = j - 1;
                }
                else if (c == '^' && i + 1 < pattern.Length) { sb.Append(Regex.Escape(wordCodes("^" + pattern[++i]))); }
                else if (c == '?') sb.Append('.');
                else if (c == '*') sb.Append(".*?");
                else if (c == '@') sb.Append('+');
                else if (c == '<') sb.Append(@"\b(?=\w)");
                else if (c == '>') sb.Append(@"\b(?<=\w)");
                else if (c == '{') { int j = pattern.IndexOf('}', i); sb.Append('{').Append(pattern.Substring(i + 1, j - i - 1).Replace(";", ",")).Append('}'); i = j; }
                else if (c == '[') { int j = pattern.IndexOf(']', i); string set = wordCodes(pattern.Substring(i + 1, j - i - 1)); sb.Append('[').Append(set.StartsWith("!") ? "^" + set.Substring(1) : set).Append(']'); i = j; }
                else if (c == '(' || c == ')') sb.Append(c);
                else sb.Append(Regex.Escape(c.ToString()));
            }
            return sb.ToString();
        }
    }

    public class Replacement
    {
        public string Text { get; set; }
        public void ClearFormatting() { }
    }
}
