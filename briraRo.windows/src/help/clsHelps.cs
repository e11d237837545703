/*
 * Builds grid setup for help rows: which columns to hide, default values for new rows, translated
 * header texts, and a value list for the is-tip column. Each column name comes from a data-layer
 * attribute constant with its square brackets removed, so it matches the grid's column key rather
 * than a bracket-quoted SQL name. The constructor keeps the data object and opens a settings table
 * over the sys schema; each method builds a fresh list on every call.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using briraRo.data;
using briraRo.foundation;
using bradavel.data;
using bradavel.data.settingstable;
using Infragistics.Win;
using bradavel.languages.foundation;
using bradavel.windows.controls.grids.collections;

namespace briraRo.windows.help
{
  public class clsHelps
  {
    private clsData private_clsData;
    private clsSettingsTable private_clsSettingsTable;
    private clsLanguages private_clsLanguages = new clsLanguages();
    public clsHelps(clsData _clsData)
    {
      private_clsData = _clsData;
      // The final true is passed straight to the settings table constructor.
      private_clsSettingsTable = new clsSettingsTable(private_clsData, briraRo.data._Variables.static_Database, briraRo.data._Variables.static_schema_sys, briraRo.data._Variables.static_table_Settings, true);
    }
    /// <summary>
    /// Hides the identifier and all three foreign keys (exam, question, answer), so only the help
    /// text and tip flag stay visible.
    /// </summary>
    public List<String> GetGridColumnsHidden()
    {
      return new List<String>() {
        briraRo.data._Variables.static_attribute_Help_ID.Replace("[", "").Replace("]", ""),
        briraRo.data._Variables.static_attribute_Help_FK_Exam.Replace("[", "").Replace("]", ""),
        briraRo.data._Variables.static_attribute_Help_FK_Question.Replace("[", "").Replace("]", ""),
        briraRo.data._Variables.static_attribute_Help_FK_Answer.Replace("[", "").Replace("]", "")
      };
    }
    /// <summary>
    /// The caller picks which parent link to fill through the attribute, so one method serves exam,
    /// question and answer help; for example parent 42 yields the pair of that column's
    /// bracket-free name and "42".
    /// </summary>
    public List<String[]> GetGridColumnsDefaultValues(String _HelpFKAttribute, Int32 _ParentID)
    {
      List<String[]> _DefaultValues = new List<String[]>();
      _DefaultValues.Add(
        new String[] {
          _HelpFKAttribute.Replace("[", "").Replace("]", ""),
          _ParentID.ToString()
        }
      );
      // New rows start with IsTip as "0", one of the two values the value list allows.
      _DefaultValues.Add(
        new String[] {
          briraRo.data._Variables.static_attribute_Help_IsTip.Replace("[", "").Replace("]", ""),
          "0"
        }
      );
      return _DefaultValues;
    }
    /// <summary>
    /// Each entry pairs a column name with a header looked up by key in the briraRo language
    /// namespace; columns without an entry get no text here.
    /// </summary>
    public List<String[]> GetGridColumnsTexts()
    {
      List<String[]> _Texts = new List<String[]>();
      _Texts.Add(new String[] {
        briraRo.data._Variables.static_attribute_Help_IsTip.Replace("[", "").Replace("]", ""),
        private_clsLanguages.GetText("table.Help.column.IsTip",briraRo.foundation._Variables.static_LanguageNamespace,"Is tip")});
      _Texts.Add(new String[] {
        briraRo.data._Variables.static_attribute_Help_Help.Replace("[", "").Replace("]", ""),
        private_clsLanguages.GetText("table.Help.column.Help",briraRo.foundation._Variables.static_LanguageNamespace,"Help")});
      return _Texts;
    }
    /// <summary>
    /// Limits IsTip cells to the strings "0" and "1", keyed by the same bracket-free column name
    /// the other methods use.
    /// </summary>
    public ValueListCollection GetGridColumnsValueLists()
    {
      ValueListCollection _ValueListCollection = new ValueListCollection();
      ValueList _IsTipValueList = new ValueList();
      _IsTipValueList.ValueListItems.Add("0");
      _IsTipValueList.ValueListItems.Add("1");
      _ValueListCollection.Add(briraRo.data._Variables.static_attribute_Help_IsTip.Replace("[", "").Replace("]", ""), _IsTipValueList);
      return _ValueListCollection;
    }
  }
}
