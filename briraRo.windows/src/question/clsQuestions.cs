/*
 * Supplies grid setup for question rows: the hidden identifier column and translated headers for
 * the visible columns. Column names are data-layer attribute constants with square brackets
 * removed so they match grid column keys. The constructor keeps the data object and opens a
 * settings table over the sys schema, as the help grid setup does.
 */
using briraRo.data;
using bradavel.data;
using bradavel.languages.foundation;
using bradavel.data.settingstable;
using bradavel.windows.controls.grids.collections;
using System.Collections.Generic;
using briraRo.foundation;

namespace briraRo.windows.question
{
  public class clsQuestions
  {
    private clsData private_clsData;
    private clsSettingsTable private_clsSettingsTable;
    private clsLanguages private_clsLanguages = new clsLanguages();
    public clsQuestions(clsData _clsData)
    {
      private_clsData = _clsData;
      private_clsSettingsTable = new clsSettingsTable(private_clsData, briraRo.data._Variables.static_Database, briraRo.data._Variables.static_schema_sys, briraRo.data._Variables.static_table_Settings, true);
    }
    /// <summary>
    /// Only the identifier is hidden, so question, order and description all stay visible.
    /// </summary>
    public List<string> GetGridColumnsHidden()
    {
      return new List<string>() {
        briraRo.data._Variables.static_attribute_Questions_ID.Replace("[", "").Replace("]", "")
      };
    }
    /// <summary>
    /// Returns name and header pairs in the order question, order, description; the question header
    /// key belongs to the briraRo namespace.
    /// </summary>
    public List<string[]> GetGridColumnsTexts()
    {
      List<string[]> _Texts = new List<string[]>();
      _Texts.Add(new string[] {
        briraRo.data._Variables.static_attribute_Questions_Question.Replace("[", "").Replace("]", ""),
        private_clsLanguages.GetText("table.Questions.column.Question",briraRo.foundation._Variables.static_LanguageNamespace,"Question")});
      // Order and description headings come from the shared bradavel language namespace, so they
      // are translated once for all tables.
      _Texts.Add(new string[] {
        briraRo.data._Variables.static_attribute_Questions_Order.Replace("[", "").Replace("]", ""),
        private_clsLanguages.GetText("global.Order",bradavel.foundation._Variables.static_LanguageNamespace,"Order")});
      _Texts.Add(new string[] {
        briraRo.data._Variables.static_attribute_Questions_Description.Replace("[", "").Replace("]", ""),
        private_clsLanguages.GetText("global.Description",bradavel.foundation._Variables.static_LanguageNamespace,"Description")});
      return _Texts;
    }
  }
}
