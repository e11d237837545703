/*
 * Translates text by requesting a public web translation page and cutting the translated text out
 * of the returned HTML. The text is taken from after a span title attribute up to the closing span
 * tag. Multi-line input is sent one line per request and rejoined with newlines. When there is no
 * connection, the page cannot be parsed or markup is left over, the input text is returned
 * unchanged.
 */
using System;
using System.Linq;
using System.Text;


using System.Net;

using bradavel.foundation;
using bradavel.foundation.network;

namespace bradavel.languages.foundation.translate
{
    public class clsGoogle
    {
        #region Methods

        public string Translate(
            string _Text,
            string _CultureInfo_Source,
            string _CultureInfo_Target
            )
        {
            //---[internet available?]----------------------
            if (!clsNetwork.HasInternetConnection())
            {
                return _Text;
            }

            string _text = "";
            if (!_Text.Contains(Environment.NewLine))
            {
                // The culture names are joined with a bar as the language pair, for example
                // en-US|de-DE, and the text is percent-encoded.
                string url = string.Format("http://www.google.com/translate_t?hl=en&ie=UTF8&text={0}&langpair={1}", Uri.EscapeDataString(_Text), _CultureInfo_Source + "|" + _CultureInfo_Target);

                WebClient webclient = new WebClient();
                webclient.Encoding = System.Text.Encoding.UTF8;
                _text = webclient.DownloadString(url);

                try
                {
                    // Skips past the first span title attribute and the end of that tag, then
                    // keeps everything up to the next closing span. A missing closing tag makes
                    // IndexOf return -1 and Substring throw, which is caught below.
                    _text = _text.Substring(_text.IndexOf("<span title=\"") + "<span title=\"".Length);
                    _text = _text.Substring(_text.IndexOf(">") + 1);
                    _text = _text.Substring(0, _text.IndexOf("</span>"));
                }
                catch (ArgumentOutOfRangeException)
                {
                    return _Text;
                }
            }
            else
            {
                // Splitting on each newline character leaves empty pieces, so a\r\nb gives a, an
                // empty piece, and b. The empty check skips them, which also drops blank lines.
                foreach (string _text_line in _Text.Split(Environment.NewLine.ToCharArray()))
                {
                    if (_text_line != "")
                    {
                        string url = string.Format("http://www.google.com/translate_t?hl=en&ie=UTF8&text={0}&langpair={1}", Uri.EscapeDataString(_text_line), _CultureInfo_Source + "|" + _CultureInfo_Target);

                        WebClient webclient = new WebClient();
                        webclient.Encoding = System.Text.Encoding.UTF8;
                        string part = webclient.DownloadString(url);

                        try
                        {
                            part = part.Substring(part.IndexOf("<span title=\"") + "<span title=\"".Length);
                            part = part.Substring(part.IndexOf(">") + 1);
                            part = part.Substring(0, part.IndexOf("</span>"));
                        }
                        catch (ArgumentOutOfRangeException)
                        {
                            // One line that cannot be parsed abandons the whole translation.
                            return _Text;
                        }

                        _text = _text + part + Environment.NewLine;
                    }
                }
            }

            // Markup left in the result means the page layout did not match, so the original text
            // is returned.
            if (_text.Contains("<span") || _text.Contains("</span"))
            {
                return _Text;
            }

            // Decoding turns HTML entities back into characters, and Trim drops the newline added
            // after the last line.
            return WebUtility.HtmlDecode(_text).Trim();
        }

        #endregion Methods

        #region Constructors

        public clsGoogle() : base() { }

        #endregion Constructors
    }
}
