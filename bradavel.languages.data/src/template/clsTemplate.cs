/*
 * Seeds a DataTable with a fixed set of per-culture rows for one key, each carrying a culture
 * code, a display name, the key and an empty text. The columns are looked up by the name strings
 * in _Variables, so the table passed in must already define columns with those names; the class
 * keeps no state and builds no schema itself. Rows go into the table in the order written, which
 * is ordinal order of the culture code.
 */
using System.Data;

namespace bradavel.languages.data.template
{
    public class clsTemplate
    {

        /// <summary>
        /// Appends thirteen new rows for _Key, one per culture, after whatever rows the table
        /// already holds; it does not look for an existing set for the same key, so two calls with
        /// one key give 26 rows unless a table constraint rejects the second batch. Each row is
        /// attached by Rows.Add right after its fields are set, so if an add throws, the rows added
        /// before it stay in the table.
        /// </summary>
        public void InsertEmptyRows(System.Data.DataTable _DataTable, string _Key)
        {
            // NewRow returns a row shaped to the table's schema but still detached; it only
            // becomes part of the table at Rows.Add, and any column not set here keeps its default
            // value.
            System.Data.DataRow _DataRow_CH_de = _DataTable.NewRow();
            _DataRow_CH_de[_Variables.static_attribute_File_CultureInfo] = "de-AT";
            _DataRow_CH_de[_Variables.static_attribute_File_Description] = "Deutsch (Österreich)";
            _DataRow_CH_de[_Variables.static_attribute_File_Key] = _Key;
            // Text starts as an empty string rather than DBNull, so a reader of this row gets ""
            // until a translation is written in.
            _DataRow_CH_de[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_CH_de);

            System.Data.DataRow _DataRow_ch = _DataTable.NewRow();
            _DataRow_ch[_Variables.static_attribute_File_CultureInfo] = "de-CH";
            _DataRow_ch[_Variables.static_attribute_File_Description] = "Deutsch (Schweiz)";
            _DataRow_ch[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_ch[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_ch);

            System.Data.DataRow _DataRow_DE = _DataTable.NewRow();
            _DataRow_DE[_Variables.static_attribute_File_CultureInfo] = "de-DE";
            _DataRow_DE[_Variables.static_attribute_File_Description] = "Deutsch (Deutschland)";
            _DataRow_DE[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_DE[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_DE);

            System.Data.DataRow _DataRow_LI = _DataTable.NewRow();
            _DataRow_LI[_Variables.static_attribute_File_CultureInfo] = "de-LI";
            _DataRow_LI[_Variables.static_attribute_File_Description] = "Deutsch (Liechtenstein)";
            _DataRow_LI[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_LI[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_LI);

            // The "default" entry sits between de-LI and en-GB because the list follows ordinal
            // order of the code: comparing "de-LI" with "default", the third characters are '-'
            // and 'f', and '-' sorts first.
            System.Data.DataRow _DataRow_default = _DataTable.NewRow();
            _DataRow_default[_Variables.static_attribute_File_CultureInfo] = "default";
            _DataRow_default[_Variables.static_attribute_File_Description] = "Default";
            _DataRow_default[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_default[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_default);

            System.Data.DataRow _DataRow_GB = _DataTable.NewRow();
            _DataRow_GB[_Variables.static_attribute_File_CultureInfo] = "en-GB";
            _DataRow_GB[_Variables.static_attribute_File_Description] = "English (England)";
            _DataRow_GB[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_GB[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_GB);

            System.Data.DataRow _DataRow_US = _DataTable.NewRow();
            _DataRow_US[_Variables.static_attribute_File_CultureInfo] = "en-US";
            _DataRow_US[_Variables.static_attribute_File_Description] = "English (US)";
            _DataRow_US[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_US[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_US);

            System.Data.DataRow _DataRow_es = _DataTable.NewRow();
            _DataRow_es[_Variables.static_attribute_File_CultureInfo] = "es-ES";
            _DataRow_es[_Variables.static_attribute_File_Description] = "Spanisch (Spanien)";
            _DataRow_es[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_es[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_es);

            System.Data.DataRow _DataRow_CHfr = _DataTable.NewRow();
            _DataRow_CHfr[_Variables.static_attribute_File_CultureInfo] = "fr-CH";
            _DataRow_CHfr[_Variables.static_attribute_File_Description] = "Französisch (Schweiz)";
            _DataRow_CHfr[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_CHfr[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_CHfr);

            System.Data.DataRow _DataRow_fr = _DataTable.NewRow();
            _DataRow_fr[_Variables.static_attribute_File_CultureInfo] = "fr-FR";
            _DataRow_fr[_Variables.static_attribute_File_Description] = "Französisch (Frankreich)";
            _DataRow_fr[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_fr[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_fr);



            System.Data.DataRow _DataRow_CHit = _DataTable.NewRow();
            _DataRow_CHit[_Variables.static_attribute_File_CultureInfo] = "it-CH";
            _DataRow_CHit[_Variables.static_attribute_File_Description] = "Italienisch (Schweiz)";
            _DataRow_CHit[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_CHit[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_CHit);

            System.Data.DataRow _DataRow_it = _DataTable.NewRow();
            _DataRow_it[_Variables.static_attribute_File_CultureInfo] = "it-IT";
            _DataRow_it[_Variables.static_attribute_File_Description] = "Italienisch (Italien)";
            _DataRow_it[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_it[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_it);

            // Thirteenth and last row; thirteen is also the value of
            // _Variables.static_CultureInfoCount, but that value is written separately there and
            // is not derived from this list.
            System.Data.DataRow _DataRow_NL = _DataTable.NewRow();
            _DataRow_NL[_Variables.static_attribute_File_CultureInfo] = "nl-NL";
            _DataRow_NL[_Variables.static_attribute_File_Description] = "Dutch (Netherlands)";
            _DataRow_NL[_Variables.static_attribute_File_Key] = _Key;
            _DataRow_NL[_Variables.static_attribute_File_Text] = "";
            _DataTable.Rows.Add(_DataRow_NL);
        }



    }
}
