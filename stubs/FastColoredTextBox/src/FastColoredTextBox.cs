// Stand-in for the FastColoredTextBox code editor (Pavel Torgashov's FastColoredTextBox, kept by the
// project as bradavel.external.FastColoredTextBox), built on a WinForms RichTextBox. It edits plain
// text, colours SQL keywords, strings and comments when Language is SQL, keeps the undo history of
// the RichTextBox and moves the caret through Selection.Start.
// Not done: its own painting (BackBrush, CharWidth/CharHeight, Paddings, DisabledColor, the
// selection colour and the registered marker styles are kept but not drawn), folding, replace mode.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace bradavel.external.FastColoredTextBox
{
    public enum Language
    {
        Custom,
        SQL
    }

    public class FastColoredTextBox : RichTextBox, ISupportInitialize
    {
        private static readonly Regex SqlKeywords = new Regex(@"\b(ADD|ALL|ALTER|AND|ANY|AS|ASC|BEGIN|BETWEEN|BY|CASE|CAST|CONVERT|COUNT|CREATE|CROSS|DECLARE|DEFAULT|DELETE|DESC|DISTINCT|DROP|ELSE|END|EXEC|EXECUTE|EXISTS|FROM|FULL|FUNCTION|GROUP|HAVING|IF|IN|INDEX|INNER|INSERT|INTO|IS|JOIN|KEY|LEFT|LIKE|MAX|MIN|NOT|NULL|ON|OR|ORDER|OUTER|PRIMARY|PROCEDURE|RETURN|RIGHT|SELECT|SET|SUM|TABLE|THEN|TOP|TRUNCATE|UNION|UPDATE|VALUES|VIEW|WHEN|WHERE|WITH)\b", RegexOptions.IgnoreCase);
        private static readonly Regex SqlStrings = new Regex(@"'(?:[^']|'')*'?");
        private static readonly Regex SqlComments = new Regex(@"--[^\n]*|/\*[\s\S]*?(\*/|$)");

        private readonly List<Style> styles = new List<Style>();
        private Language language = Language.Custom;
        private bool colouring;

        public FastColoredTextBox()
        {
            Selection = new Range(this);
            AcceptsTab = true;
            WordWrap = false;
        }

        public Language Language
        {
            get { return language; }
            set
            {
                language = value;
                Colour();
            }
        }

        // True once the text changed since it was last set to false.
        public bool IsChanged { get; set; }

        public Range Selection { get; private set; }

        // Zoom in percent.
        public int Zoom
        {
            get { return (int)(ZoomFactor * 100); }
            set { ZoomFactor = value / 100f; }
        }

        public bool IsReplaceMode { get; set; }
        public Size AutoScrollMinSize { get; set; }
        public Brush BackBrush { get; set; }
        public int CharHeight { get; set; }
        public int CharWidth { get; set; }
        public Color DisabledColor { get; set; }
        public Padding Paddings { get; set; }
        public new Color SelectionColor { get; set; }

        public void AddStyle(Style style)
        {
            styles.Add(style);
        }

        public void ClearStylesBuffer()
        {
            styles.Clear();
        }

        public void DoCaretVisible()
        {
            ScrollToCaret();
        }

        protected override void OnTextChanged(System.EventArgs e)
        {
            if (colouring) return;
            IsChanged = true;
            Colour();
            base.OnTextChanged(e);
        }

        // Colours the SQL text in place and puts the caret and selection back.
        private void Colour()
        {
            if (colouring || TextLength == 0) return;
            colouring = true;
            int start = SelectionStart, length = SelectionLength;
            try
            {
                string text = Text;
                base.SelectAll();
                base.SelectionColor = ForeColor;
                if (language == Language.SQL)
                {
                    Paint(SqlKeywords.Matches(text), Color.Blue);
                    Paint(SqlStrings.Matches(text), Color.Brown);
                    Paint(SqlComments.Matches(text), Color.Green);
                }
            }
            finally
            {
                Select(start, length);
                colouring = false;
            }
        }

        private void Paint(MatchCollection matches, Color colour)
        {
            foreach (Match match in matches)
            {
                Select(match.Index, match.Length);
                base.SelectionColor = colour;
            }
        }

        public void BeginInit() { }

        public void EndInit() { }
    }

    // A line and character position in the text.
    public struct Place
    {
        public int iChar;
        public int iLine;

        public Place(int iChar, int iLine)
        {
            this.iChar = iChar;
            this.iLine = iLine;
        }

        public static Place Empty { get { return new Place(); } }
    }

    // The selection of the editor; setting Start puts the caret at that place.
    public class Range
    {
        private readonly FastColoredTextBox textBox;

        internal Range(FastColoredTextBox textBox)
        {
            this.textBox = textBox;
        }

        public Place Start
        {
            get
            {
                int line = textBox.GetLineFromCharIndex(textBox.SelectionStart);
                return new Place(textBox.SelectionStart - textBox.GetFirstCharIndexFromLine(line), line);
            }
            set
            {
                int first = textBox.GetFirstCharIndexFromLine(value.iLine);
                textBox.Select((first < 0 ? textBox.TextLength : first) + value.iChar, 0);
            }
        }
    }

    public abstract class Style
    {
    }

    // Marks text with a background brush.
    public class MarkerStyle : Style
    {
        public MarkerStyle(Brush backgroundBrush)
        {
        }
    }
}
