/*
 * Converts between HTML tables and ADO.NET DataSets in both directions. GetHtmlFromDataSet renders
 * every non-empty DataTable as an XHTML table, with inline CSS built from the given fonts and
 * colors. GetDataSetFromURL fetches a page through GetHttpResponse, strips a few tags, and scans
 * tables, rows and cells with regular expressions. It relies on CreateDataTableInitial to start
 * each table with a single integer ID column and on CreateDataTableColumns to add the named
 * columns. GetDataSetFromHTML instead parses markup with HtmlAgilityPack and XPath. The methods
 * keep no instance state and share only the static patterns.
 */
using System;
using System.Text.RegularExpressions;
using System.Net;
using SqlServer = Microsoft.SqlServer.Server;
using System.Data;
using System.IO;
using System.Drawing;
using HtmlAgilityPack;
namespace bradavel.data.html
{
	public class clsHTML
	{
		// Constants (also Static)
		private static String private_TableExpression = "<table[^>]*>(.*?)</table>";
		/// <summary>
		/// Each pattern captures an element's inner markup in group 1. The lazy .*? ends a match at
		/// the first matching close tag, so a nested element closes its parent's match early.
		/// Callers pass Singleline so that content may span lines.
		/// </summary>
		private static String private_RowExpression = "<tr[^>]*>(.*?)</tr>";
		private static String private_ColumnExpression = "<td[^>]*>(.*?)</td>";
		private static String private_HeaderExpression = "<th[^>]*>(.*?)</th>";

		/// <summary>
		/// Returns a string of valid XHTML using the DataSet as input to create <table>
		/// sections and the DataTable name for the table caption
		/// </summary>
		/// <param name="_DataSet">DataSet that holds the DataTables for the HTML document</param>
		/// <param name="_PageTitle">Title of the HTML document</param>
		/// <param name="_WithPageHeader">True to wrap the output in a complete XHTML document</param>
		public string GetHtmlFromDataSet(DataSet _DataSet, string _PageTitle, bool _WithPageHeader, Font _TitleFont, Color _TitleFontColor, Font _TableTitleFont, Color _TableTitleFontColor, Font _TableHeaderFont, Color _TableHeaderFontColor, Font _TableContentFont, Color _TableContentFontColor, bool _FirstDataRowIsHeader, int _BorderWidth, Color _BorderColor)
		{
			// Serves only as the out target of Single.TryParse in the table-title test below.
			float _Float = 0;
			string SpecialTitleFontStyles = "";
			// If both Underline and Strikeout are set, two text-decoration declarations are
			// appended, and under CSS rules the later one, line-through, takes effect.
			if (_TitleFont.Bold == true) { SpecialTitleFontStyles += "font-weight: bold; "; }
			if (_TitleFont.Italic == true) { SpecialTitleFontStyles += "font-style: italic; "; }
			if (_TitleFont.Underline == true) { SpecialTitleFontStyles += "text-decoration: underline; "; }
			if (_TitleFont.Strikeout == true) { SpecialTitleFontStyles += "text-decoration: line-through; "; }

			string SpecialTableTitleFontStyles = "";
			if (_TableTitleFont.Bold == true) { SpecialTableTitleFontStyles += "font-weight: bold; "; }
			if (_TableTitleFont.Italic == true) { SpecialTableTitleFontStyles += "font-style: italic; "; }
			if (_TableTitleFont.Underline == true) { SpecialTableTitleFontStyles += "text-decoration: underline; "; }
			if (_TableTitleFont.Strikeout == true) { SpecialTableTitleFontStyles += "text-decoration: line-through; "; }

			string SpecialTableHeaderFontStyles = "";
			if (_TableHeaderFont.Bold == true) { SpecialTableHeaderFontStyles += "font-weight: bold; "; }
			if (_TableHeaderFont.Italic == true) { SpecialTableHeaderFontStyles += "font-style: italic; "; }
			if (_TableHeaderFont.Underline == true) { SpecialTableHeaderFontStyles += "text-decoration: underline; "; }
			if (_TableHeaderFont.Strikeout == true) { SpecialTableHeaderFontStyles += "text-decoration: line-through; "; }

			string SpecialTableContentFontStyles = "";
			if (_TableContentFont.Bold == true) { SpecialTableContentFontStyles += "font-weight: bold; "; }
			if (_TableContentFont.Italic == true) { SpecialTableContentFontStyles += "font-style: italic; "; }
			if (_TableContentFont.Underline == true) { SpecialTableContentFontStyles += "text-decoration: underline; "; }
			if (_TableContentFont.Strikeout == true) { SpecialTableContentFontStyles += "text-decoration: line-through; "; }

			// The DOCTYPE and head are used only when _WithPageHeader is true. The page title is
			// HTML-encoded, as is every name and cell value written below.
			string _BeginBodyXHTML = "<!DOCTYPE html PUBLIC \"-//W3C//DTD XHTML 1.0 Strict//EN\"\r\n";
			_BeginBodyXHTML += "   \"http://www.w3.org/TR/xhtml1/DTD/xhtml1-strict.dtd\">\r\n";
			_BeginBodyXHTML += "<html xmlns=\"http://www.w3.org/1999/xhtml\" xml:lang=\"en\" lang=\"en\">\r\n";
			_BeginBodyXHTML += "<head>\r\n";
			_BeginBodyXHTML += "   <meta http-equiv=\"Content-Type\" content=\"text/html;charset=utf-8\" />\r\n";
			_BeginBodyXHTML += "   <title>" + WebUtility.HtmlEncode(_PageTitle) + "</title>\r\n";
			_BeginBodyXHTML += "</head>\r\n";
			_BeginBodyXHTML += "<body>\r\n";
			string _EndBodyXHTML = "</body>\r\n";
			_EndBodyXHTML += "</html>\r\n";

			string _DataSetXHTML = "";
			// The short-circuit && keeps a null DataSet from being dereferenced here, ahead of the
			// null return further down. A DataSet still carrying the default name "NewDataSet"
			// gets no h1.
			if (_DataSet != null && _DataSet.DataSetName != "NewDataSet")
			{
				// Rebuilding the color from R, G and B drops alpha and any known-color name, so
				// ColorTranslator.ToHtml yields a #RRGGBB value.
				_DataSetXHTML = "<h1 style=\"font-family: " + _TitleFont.FontFamily.Name + "; font-size: " + _TitleFont.SizeInPoints.ToString() + "pt; color: " + ColorTranslator.ToHtml(Color.FromArgb(_TitleFontColor.R, _TitleFontColor.G, _TitleFontColor.B)) + "; ";
				_DataSetXHTML += SpecialTitleFontStyles + "\">" + WebUtility.HtmlEncode(_DataSet.DataSetName) + "</h1>\r\n";
			}
			string _TableXHTML = "";
			if (_DataSet == null)
			{
				// The failure reports are plain text rather than markup, so callers receive them
				// as if they were the HTML result.
				return "DataSet is empty";
			}
			else if (_DataSet.Tables.Count == 0)
			{
				return "DataSet has no tables";
			}
			else
			{
				foreach (DataTable _DataTable in _DataSet.Tables)
				{
					// A table with no rows produces no output at all: no title, no spacer and no
					// header row.
					if (_DataTable.Rows.Count > 0)
					{
						// An h2 title is written only for a non-empty name that is not a number
						// and not a six-character name beginning with "Table". For example,
						// "Sales" gets an h2, while "Table1" and "42" get the spacer div.
						// "Table12" has seven characters, so it gets an h2.
						if (_DataTable.TableName != "" &&
							 (_DataTable.TableName.Length != 6 ||
								_DataTable.TableName.Substring(0, 5) != "Table") &&
							 Single.TryParse(_DataTable.TableName, out _Float) == false)
						{
							_TableXHTML += "<h2 style=\"font-family: " + _TableTitleFont.FontFamily.Name + "; font-size: " + _TableTitleFont.SizeInPoints.ToString() + "pt; color: " + ColorTranslator.ToHtml(Color.FromArgb(_TableTitleFontColor.R, _TableTitleFontColor.G, _TableTitleFontColor.B)) + "; ";
							_TableXHTML += SpecialTableTitleFontStyles + "\">" + WebUtility.HtmlEncode(_DataTable.TableName) + "</h2>\r\n";
						}
						else
						{
							_TableXHTML += "<div>\r\n";
							_TableXHTML += "<br />\r\n";
							_TableXHTML += "</div>\r\n";
						}

						// In this mode the first data row is drawn with the header font in place
						// of the column names, and the names themselves are never written.
						if (_FirstDataRowIsHeader == true)
						{
							bool _FirstRow = true;
							// The font, size and color entries in the table style are left empty.
							// Fonts and borders are applied on each cell instead.
							_TableXHTML += "<table style=\"font-family: ; font-size: ; color: ; border-collapse: collapse;\" cellpadding=\"6\">\r\n";
							foreach (DataRow _Row in _DataTable.Rows)
							{
								if (_FirstRow == true)
								{
									_TableXHTML += "<tr>\r\n";
									foreach (DataColumn _Column in _DataTable.Columns)
									{
										_TableXHTML += "<td style=\"font-family: " + _TableHeaderFont.FontFamily.Name + "; font-size: " + _TableHeaderFont.SizeInPoints.ToString() + "pt; color: " + ColorTranslator.ToHtml(Color.FromArgb(_TableHeaderFontColor.R, _TableHeaderFontColor.G, _TableHeaderFontColor.B)) + "; ";
										_TableXHTML += "border: " + _BorderWidth.ToString() + "px solid " + ColorTranslator.ToHtml(Color.FromArgb(_BorderColor.R, _BorderColor.G, _BorderColor.B)) + ";";
										_TableXHTML += SpecialTableHeaderFontStyles + "\">";
										_TableXHTML += WebUtility.HtmlEncode(_Row[_Column.ColumnName].ToString()) + "</td>\r\n";
									}
									_TableXHTML += "</tr>\r\n";
								}
								else
								{
									_TableXHTML += "<tr>\r\n";
									foreach (DataColumn _Column in _DataTable.Columns)
									{
										_TableXHTML += "<td style=\"font-family: " + _TableContentFont.FontFamily.Name + "; font-size: " + _TableContentFont.SizeInPoints.ToString() + "pt; color: " + ColorTranslator.ToHtml(Color.FromArgb(_TableContentFontColor.R, _TableContentFontColor.G, _TableContentFontColor.B)) + "; ";
										_TableXHTML += "border: " + _BorderWidth.ToString() + "px solid " + ColorTranslator.ToHtml(Color.FromArgb(_BorderColor.R, _BorderColor.G, _BorderColor.B)) + ";";
										_TableXHTML += SpecialTableContentFontStyles + "\">";
										_TableXHTML += WebUtility.HtmlEncode(_Row[_Column.ColumnName].ToString()) + "</td>\r\n";
									}
									_TableXHTML += "</tr>\r\n";
								}
								// Cleared after every row, so only the first row of the table
								// takes the header branch.
								_FirstRow = false;
							}
							_TableXHTML += "</table>\r\n";
						}
						else
						{
							// In this mode a header row is built from the column names, and then
							// every data row follows with the content font.
							_TableXHTML += "<table style=\"font-family: ; font-size: ; color: ; border-collapse: collapse;\" cellpadding=\"6\">\r\n";
							_TableXHTML += "<tr>\r\n";
							foreach (DataColumn _Column in _DataTable.Columns)
							{
								_TableXHTML += "<td style=\"font-family: " + _TableHeaderFont.FontFamily.Name + "; font-size: " + _TableHeaderFont.SizeInPoints.ToString() + "pt; color: " + ColorTranslator.ToHtml(Color.FromArgb(_TableHeaderFontColor.R, _TableHeaderFontColor.G, _TableHeaderFontColor.B)) + "; ";
								_TableXHTML += "border: " + _BorderWidth.ToString() + "px solid " + ColorTranslator.ToHtml(Color.FromArgb(_BorderColor.R, _BorderColor.G, _BorderColor.B)) + ";";
								_TableXHTML += SpecialTableHeaderFontStyles + "\">";
								_TableXHTML += WebUtility.HtmlEncode(_Column.ColumnName) + "</td>\r\n";
							}
							_TableXHTML += "</tr>\r\n";
							foreach (DataRow _Row in _DataTable.Rows)
							{
								_TableXHTML += "<tr>\r\n";
								foreach (DataColumn _Column in _DataTable.Columns)
								{
									_TableXHTML += "<td style=\"font-family: " + _TableContentFont.FontFamily.Name + "; font-size: " + _TableContentFont.SizeInPoints.ToString() + "pt; color: " + ColorTranslator.ToHtml(Color.FromArgb(_TableContentFontColor.R, _TableContentFontColor.G, _TableContentFontColor.B)) + "; ";
									_TableXHTML += "border: " + _BorderWidth.ToString() + "px solid " + ColorTranslator.ToHtml(Color.FromArgb(_BorderColor.R, _BorderColor.G, _BorderColor.B)) + ";";
									_TableXHTML += SpecialTableContentFontStyles + "\">";
									_TableXHTML += WebUtility.HtmlEncode(_Row[_Column.ColumnName].ToString()) + "</td>\r\n";
								}
								_TableXHTML += "</tr>\r\n";
							}
							_TableXHTML += "</table>\r\n";
						}
					}
				}
				// The title and tables are the same in both cases; the flag only decides whether
				// they are wrapped in the head and body markup.
				if (_WithPageHeader)
				{
					return _BeginBodyXHTML + _DataSetXHTML + _TableXHTML + _EndBodyXHTML;
				}
				else
				{
					return _DataSetXHTML + _TableXHTML;
				}
			}
		}

		/// <summary>
		/// Returns one DataTable per scanned table or table section. If the fetch fails, it returns
		/// a single table with ID and ErrorMessage columns holding one row.
		/// </summary>
		public DataSet GetDataSetFromURL(string _URL,
													string _ProxyServer,
													string _ProxyUsername,
													string _ProxyPassword,
													string _NetworkUsername,
													string _NetworkPassword,
													string _URLResponseContainsBegin,
													string _URLResponseContainsEnd)
		{
			string[] _Response;
			string _HTMLContent = "";
			DataSet _Output = new DataSet();
			DataTable _DataTable;
			DataRow _DataRow;
			int i = 0;
			// Declared outside the table loop, so its value carries over from the last row of one
			// table match to the first row of the next.
			bool _ContinuationPage = false;

			_Response = GetHttpResponse(_URL, _ProxyServer, _ProxyUsername, _ProxyPassword, _NetworkUsername, _NetworkPassword, _URLResponseContainsBegin, _URLResponseContainsEnd);
			if (_Response[0] == "ERROR")
			{
				// The error is also sent to the client pipe only when running inside SQL Server's
				// CLR context.
				if (SqlServer.SqlContext.IsAvailable == true)
				{
					SqlServer.SqlContext.Pipe.Send(_Response[1] + "\n");
				}
				_DataTable = new DataTable();
				_DataTable.Columns.Add("ID", typeof(int));
				_DataTable.Columns.Add("ErrorMessage", typeof(string));
				_DataTable.Rows.Add(1, _Response[1]);
				_Output.Tables.Add(_DataTable);
			}
			else
			{
				_HTMLContent = _Response[1];
				// Only the exact upper- and lower-case forms listed are removed, so a mixed-case
				// tag such as <Thead> stays in the content. Every </span> is removed, but only
				// span openings with class="changed".
				_HTMLContent = _HTMLContent.Replace("<THEAD>", "").Replace("</THEAD>", "").Replace("<thead>", "").Replace("</thead>", "");
				_HTMLContent = _HTMLContent.Replace("<STRONG>", "").Replace("</STRONG>", "").Replace("<strong>", "").Replace("</strong>", "");
				_HTMLContent = _HTMLContent.Replace("<span class=\"changed\">", "").Replace("</span>", "");
				Regex _TableRegex = new Regex(private_TableExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase);
				MatchCollection _Tables = _TableRegex.Matches(_HTMLContent);

				foreach (Match _TableMatch in _Tables)
				{
					i = 0;
					// Each table match starts from a fresh table that holds only the ID column.
					// The counter i numbers its rows.
					_DataTable = CreateDataTableInitial();
					try
					{
						Regex _RowRegex = new Regex(private_RowExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase);
						MatchCollection _Rows = _RowRegex.Matches(_TableMatch.Value);
						foreach (Match _RowMatch in _Rows)
						{
							bool _AddTable = false;

							// A row containing both literal fragments counts as a section
							// separator. It ends the current DataTable and starts a new one, and
							// is never stored itself.
							if (_RowMatch.Value.ToString().Contains("<tr><td colspan=") &&
								 _RowMatch.Value.ToString().Contains("&nbsp;</td></tr>"))
							{
								//Table Header/Footer found
								_AddTable = true;
								// Because _AddTable has just been set, this block runs on every
								// separator row.
								if (_DataTable.Rows.Count > 0 || _AddTable == true || _ContinuationPage == true)
								{
									// A table whose columns were built on the immediately
									// preceding row is dropped rather than saved. Otherwise the
									// table is saved only if it has rows and at least one column
									// besides ID.
									if (_ContinuationPage == false)
									{
										if (_DataTable.Rows.Count > 0 && _DataTable.Columns.Count > 1)
										{
											_Output.Tables.Add(_DataTable);
										}
									}
									_DataTable = CreateDataTableInitial();
									i = 0;
								}
							}

							// After the reset the flag is set again only by column creation below,
							// so it stays true for exactly one following row.
							_ContinuationPage = false; //Reset this indicator

							// The first non-separator row of a new table, when only ID exists,
							// defines the columns.
							if (_DataTable.Columns.Count == 1 && _AddTable == false)
							{
								CreateDataTableColumns(ref _DataTable, _TableMatch.Value, _Rows, _RowMatch);
								_ContinuationPage = true;
							}

							// The row with i == 0 is the one that defined the columns, so it is
							// not stored as data. A one-row table is excluded because
							// CreateDataTableColumns already stored its single row.
							if (_DataTable.Columns.Count > 1 && i != 0 && _Rows.Count > 1 && _AddTable == false)
							{
								_DataRow = _DataTable.NewRow();
								int j = 0;
								// The ID cell gets the row counter. For example, after a header
								// row (i = 0), the next row is stored with ID 1.
								_DataRow[j] = i;
								j = 1;
								// Only td cells are read, and they fill columns from index 1
								// onward in order. th cells in a data row are ignored.
								MatchCollection _Columns = Regex.Matches(_RowMatch.Value, private_ColumnExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase);
								foreach (Match _ColumnMatch in _Columns)
								{
									string _AddRowText = _ColumnMatch.Groups[1].ToString().Trim().Replace("&nbsp;", "");
									// Month abbreviations Mär, Mai, Okt and Dez become English,
									// including Mär with its umlaut turned into '?' or U+FFFD.
									// Every month is then turned into two digits, so "-Okt-" ends
									// up as "-10-".
									_AddRowText = _AddRowText.Replace("-Mär-", "-Mar-").Replace("-Mai-", "-May-").Replace("-Okt-", "-Oct-").Replace("-Dez-", "-Dec-").Replace("-M?r-", "-Mar-").Replace("-M\uFFFDr-", "-Mar-");
									_AddRowText = _AddRowText.Replace("-Jan-", "-01-").Replace("-Feb-", "-02-").Replace("-Mar-", "-03-").Replace("-Apr-", "-04-").Replace("-May-", "-05-").Replace("-Jun-", "-06-").Replace("-Jul-", "-07-").Replace("-Aug-", "-08-").Replace("-Sep-", "-09-").Replace("-Oct-", "-10-").Replace("-Nov-", "-11-").Replace("-Dec-", "-12-");

									if (_AddRowText.Contains("<A HREF") || _AddRowText.Contains("<a href"))
									{
										// The loop keeps only the text after the last double
										// quote. For example, <a href="x">Name</a> splits into <a
										// href=, x and >Name</a>, and the last piece is cleaned to
										// "Name".
										string[] _snippets = _AddRowText.Split('"');
										foreach (string _snippet in _snippets)
										{
											_AddRowText = _snippet.Replace(">", "").Replace("</A", "").Replace("</a", "");
										}
										// The match on "<TR class=LT>" is case-sensitive. An empty
										// cell in such a row becomes "total", an empty link cell
										// elsewhere becomes "-", and any stored text has its
										// single quotes removed.
										if (_RowMatch.ToString().Contains("<TR class=LT>") && _AddRowText.Trim() == "")
										{
											_DataRow[j] = "total";
										}
										else
										{
											if (_AddRowText.Trim() == "")
											{
												_DataRow[j] = "-";
											}
											else
											{
												_DataRow[j] = _AddRowText.Trim().Replace("'", "");
											}
										}
									}
									else
									{
										// Same rule as for link cells, except that an empty plain
										// cell is stored as an empty string rather than "-".
										if (_RowMatch.ToString().Contains("<TR class=LT>") && _AddRowText.Trim() == "")
										{
											_DataRow[j] = "total";
										}
										else
										{
											if (_AddRowText.Trim() == "")
											{
												_DataRow[j] = "";
											}
											else
											{
												_DataRow[j] = _AddRowText.Trim().Replace("'", "");
											}
										}
									}
									j++;
								}
								_DataTable.Rows.Add(_DataRow);
							}

							// Separator rows do not advance the counter, so the first row after a
							// separator again has i == 0.
							if (_AddTable == false)
							{
								i++;
							}
						}
					}
					catch
					{
						throw;
					}
					// Whatever table is in progress when the rows run out is always added, even if
					// it is empty. An exception while reading rows, such as a row with more cells
					// than columns, is passed on, so no partly filled table is returned.
					_Output.Tables.Add(_DataTable);
				}
			}
			return _Output;
		}

		/// <summary>
		/// Returns a two-element array: either "SUCCESS" and the response body, or "ERROR" and an
		/// error text. Only WebException is caught, so other failures, such as a malformed URL,
		/// propagate to the caller.
		/// </summary>
		public string[] GetHttpResponse(string _URL, string _ProxyServer, string _ProxyUsername, string _ProxyPassword, string _NetworkUsername, string _NetworkPassword, string _URLResponseContainsBegin, string _URLResponseContainsEnd)
		{
			string _Response = "";
			bool _ErrFlag = false;
			string _Err1 = "";
			string _Err2 = "";

			// The begin and end markers bound the excerpt that is cut from error text further
			// down. Empty arguments fall back to these defaults.
			if (_URLResponseContainsBegin == "")
			{
				_URLResponseContainsBegin = "QNotFound:";
			}
			if (_URLResponseContainsEnd == "")
			{
				_URLResponseContainsEnd = "</span>";
			}

			HttpWebRequest _HTTPRequest = (HttpWebRequest)WebRequest.Create(_URL);

			_Response = "before WebProxy";
			WebProxy _WebProxy = new WebProxy();

			if (_ProxyServer != "")
			{
				_WebProxy.Address = new Uri(_ProxyServer);
				_WebProxy.Credentials = new NetworkCredential(_ProxyUsername, _ProxyPassword);
			}
			else
			{
				_WebProxy.Credentials = new NetworkCredential(_ProxyUsername, _ProxyPassword);
			}

			_Response = "before set WebProxy";
			_HTTPRequest.Proxy = _WebProxy;

			// The network credentials are separate from the proxy credentials. A Timeout of -1 is
			// Timeout.Infinite, so the request waits without limit.
			_HTTPRequest.Credentials = new NetworkCredential(_NetworkUsername, _NetworkPassword);
			_HTTPRequest.PreAuthenticate = true;
			_HTTPRequest.Timeout = -1;
			HttpWebResponse _HttpWebResponse = null;
			_Response = "before GetResponse";
			try
			{
				_HttpWebResponse = (HttpWebResponse)_HTTPRequest.GetResponse();
			}
			catch (WebException pEx)
			{
				_Response = "GetResponse Error: " + pEx.Message;
				_ErrFlag = true;
				// _Response already holds the message, so _Err1 contains it twice, followed by the
				// stack trace.
				_Err1 = _Response + pEx.Message + pEx.StackTrace;
				// For HTTP status errors, the server's error body is appended. If that response is
				// null, _Err2 stays empty.
				if (pEx.Status == WebExceptionStatus.ProtocolError)
				{
					HttpWebResponse resp = (HttpWebResponse)pEx.Response;
					if (resp != null)
					{
						Stream s = resp.GetResponseStream();
						StreamReader sr = new StreamReader(s);
						_Err2 = _Err1 + sr.ReadToEnd();
					}
				}
				else
				{
					_Err2 = _Err1;
				}
			}

			if (_ErrFlag == true)
			{
				// Keeps the text from the first begin marker up to the next end marker. For
				// example, "...QNotFound: abc</span>..." becomes "QNotFound: abc". If no end
				// marker follows, the second Substring throws inside the empty catch, and the text
				// from the begin marker to the end is kept.
				if (_Err2.Contains(_URLResponseContainsBegin))
				{
					try
					{
						_Err2 = _Err2.Substring(_Err2.IndexOf(_URLResponseContainsBegin), _Err2.Length - _Err2.IndexOf(_URLResponseContainsBegin));
						_Err2 = _Err2.Substring(0, _Err2.IndexOf(_URLResponseContainsEnd));
					}
					catch { }
				}
				return new string[2] { "ERROR", _Err2 };
			}
			else
			{
				_Response = "GetResponse Success";
				Stream _HTTPResponseStream = _HttpWebResponse.GetResponseStream();
				// StreamReader's default encoding is UTF-8, switched by a byte-order mark when
				// present, and the response headers are not consulted.
				StreamReader _StreamReader = new StreamReader(_HTTPResponseStream);
				return new string[2] { "SUCCESS", _StreamReader.ReadToEnd() };
			}
		}

		/// <summary>
		/// GetDataSetFromURL treats a table whose Columns.Count is 1 as one still waiting for its
		/// columns, which depends on this single ID column.
		/// </summary>
		private DataTable CreateDataTableInitial()
		{
			DataTable _DataTable = new DataTable() { Columns = { { "ID", System.Type.GetType("System.Int32") } } };
			return _DataTable;
		}

		/// <summary>
		/// Adds columns to the passed table in one of three ways. If the table markup has any th,
		/// every th in the whole table becomes a column name. Otherwise, in a multi-row table, the
		/// current row's td texts become the names.
		/// </summary>
		private void CreateDataTableColumns(ref DataTable _DataTable, string _TableHTML, MatchCollection _Rows, Match _Row)
		{
			if (_TableHTML.Contains("<th") || _TableHTML.Contains("<TH"))
			{
				Regex _HeaderRegex = new Regex(private_HeaderExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase);
				MatchCollection _Headers = _HeaderRegex.Matches(_TableHTML);
				foreach (Match _HeaderMatch in _Headers)
				{
					// Names are raw inner markup with only &nbsp; removed. Adding a name twice
					// makes DataColumnCollection throw a DuplicateNameException.
					_DataTable.Columns.Add(_HeaderMatch.Groups[1].ToString().Replace("&nbsp;", ""));
				}
			}
			else
			{
				if (_Rows.Count > 1)
				{
					MatchCollection _Columns = Regex.Matches(_Row.Value, private_ColumnExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase);
					foreach (Match _ColumnMatch in _Columns)
					{
						_DataTable.Columns.Add(_ColumnMatch.Groups[1].ToString().Replace("<em>", "").Replace("</em>", "").Replace("&nbsp;", ""));
					}
				}
				else
				{
					// A single-row table gets generic names "Column 1" to "Column n", where n is
					// the number of td in the first row of the first table match. That row is then
					// stored as data with ID 1.
					for (int i = 1; i <= Regex.Matches(Regex.Matches(Regex.Matches(_TableHTML, private_TableExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase)[0].ToString(), private_RowExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase)[0].ToString(), private_ColumnExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase).Count; i++)
					{
						_DataTable.Columns.Add("Column " + i.ToString().Replace("&nbsp;", ""));
					}

					DataRow _DataRow = _DataTable.NewRow();
					int j = 0;
					_DataRow[j] = 1;
					j = 1;
					MatchCollection _Columns = Regex.Matches(_Row.Value, private_ColumnExpression, RegexOptions.Multiline | RegexOptions.Singleline | RegexOptions.IgnoreCase);
					foreach (Match _ColumnMatch in _Columns)
					{
						_DataRow[j] = _ColumnMatch.Groups[1].ToString().Replace("&nbsp;", "");
						j++;
					}
					_DataTable.Rows.Add(_DataRow);
				}
			}
		}

		/// <summary>
		/// Returns one DataTable per matching table whose markup is not blank. An empty _TableID
		/// selects every table. In HtmlAgilityPack, SelectNodes returns null when nothing matches,
		/// so a document with no matching table makes the foreach throw.
		/// </summary>
		public DataSet GetDataSetFromHTML(string _HTMLString, string _TableID, bool _FirstRowIsHeader)
		{
			DataSet _DataSet = new DataSet();
			HtmlDocument hDoc = new HtmlDocument();
			hDoc.LoadHtml(_HTMLString);
			string _CSSPath = string.Empty;

			if (_TableID == "")
			{
				_CSSPath = "//table";
			}
			else
			{
				_CSSPath = "//table[@id='" + _TableID + "']";
			}
			foreach (HtmlNode n in hDoc.DocumentNode.SelectNodes(_CSSPath))
			{
				// The DataTable is named after the table's id attribute.
				DataTable _DataTable = new DataTable(n.Id);
				if (n.InnerHtml.Trim() != "")
				{
					// Only tr elements that are direct children, or children of a direct tbody or
					// thead, are read.
					foreach (HtmlNode row in n.SelectNodes("tr|thead/tr|tbody/tr"))
					{
						// In both modes the first row only defines the columns, and its cells are
						// never stored as data.
						if (_DataTable.Columns.Count == 0)
						{
							if (_FirstRowIsHeader)
							{
								// Header names are taken only up to the first cell with empty
								// text after the first cell. Later cells are then joined into
								// the last column.
								for (int i = 0; i < row.SelectNodes("th|td").Count; i++)
									if (row.SelectNodes("th|td")[i].InnerText != "" || i == 0)
									{
										// InnerText is used as-is, so entities such as &nbsp;
										// remain in the names. Two cells with the same text make
										// the column add throw.
										_DataTable.Columns.Add(row.SelectNodes("th|td")[i].InnerText, typeof(string));
									}
									else
									{
										break;
									}
							}
							else
							{
								// Generic names are numbered from zero: Column0, Column1 and so
								// on.
								for (int i = 0; i < row.SelectNodes("th|td").Count; i++)
									_DataTable.Columns.Add("Column" + i, typeof(string));
							}
						}
						else
						{
							DataRow dr = _DataTable.NewRow();
							int dcCounter = 0;
							foreach (HtmlNode cell in row.SelectNodes("th|td"))
							{
								// Cells beyond the column count are appended to the last column.
								// For example, with 3 columns, a row of 5 cells puts the texts of
								// cells 3, 4 and 5 together in column index 2. Missing cells leave
								// their columns DBNull.
								if (_DataTable.Columns.Count > dcCounter)
								{
									dr[dcCounter] = cell.InnerText;
								}
								else
								{
									dr[_DataTable.Columns.Count - 1] += cell.InnerText;
								}

								dcCounter++;
							}

							_DataTable.Rows.Add(dr);
						}
					}
					// A table whose inner markup is only whitespace is skipped and does not appear
					// in the DataSet.
					_DataSet.Tables.Add(_DataTable);
				}
			}
			return _DataSet;
		}
	}
}
