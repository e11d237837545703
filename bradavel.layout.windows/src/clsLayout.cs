/*
 * Applies look-and-feel settings and saved window positions to Windows Forms and Infragistics
 * controls. Layout values come from an XML file per namespace, built from a prefix, the namespace
 * and a suffix under the executable path. The values are cached as one DataTable per namespace
 * inside a shared static DataSet, with one shared DataView used to look up rows. GetLayout turns a
 * matching row's Type and Value strings into a typed object, or returns the caller's fallback when
 * it cannot. The two SetFont overloads ask GetLayout for every font part, and ResizeForm sizes and
 * places a form from values read through clsSettings.
 */
using bradavel.foundation;
using bradavel.foundation.settings;
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace bradavel.layout.windows
{
    /// <summary>
    /// Holds no instance fields: every cached layout lives in static members of
    /// bradavel.layout.foundation._Variables, so all instances share one DataSet and one DataView,
    /// and a call on one instance changes what the others see.
    /// </summary>
    public class clsLayout
    {
        #region public functions
        /// <summary>
        /// Forces a fresh read of one namespace's layout file and makes its first table the current
        /// lookup view.
        /// </summary>
        public void Reload(string _Namespace)
        {
            string Filename = "";
            // The file name is prefix + namespace + suffix, so a namespace "Main" reads prefix +
            // "Main" + suffix. GetLayout builds the same name, so both methods must keep the same
            // scheme.
            Filename = bradavel.layout.foundation._Variables.static_LayoutFilenamePrefix + _Namespace + bradavel.layout.foundation._Variables.static_LayoutFilenameSuffix;

            // The path is joined by plain concatenation with no separator added, so
            // static_ExecutablePath has to end in a directory separator for the file to resolve
            // inside that folder.
            string LayoutFilePath = bradavel.foundation._Variables.static_ExecutablePath + Filename;

            // Replacing both shared objects drops every namespace table that GetLayout had cached,
            // not just this namespace's, so later lookups for other namespaces reload their files.
            bradavel.layout.foundation._Variables.static_DataViewLayouts = new DataView();
            bradavel.layout.foundation._Variables.static_DataSetLayouts = new DataSet();

            // No File.Exists check is made here, unlike in GetLayout, so the layout file must
            // exist or ReadXml throws.
            bradavel.layout.foundation._Variables.static_DataSetLayouts.ReadXml(LayoutFilePath);

            // A view is bound only when the file yields exactly one table. With zero or several
            // tables the view stays the empty DataView created above and has no Table.
            if (bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables.Count == 1)
            {
                bradavel.layout.foundation._Variables.static_DataViewLayouts = new DataView(bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables[0]);
            }
        }

        /// <summary>
        /// Looks up one property of one namespace and returns it converted to the type named in the
        /// row's Type column. It loads the namespace file on first use, caches the file's first
        /// table in the shared DataSet, and points the shared DataView at that table. In every case
        /// where no single row matches, or the type or value string is not recognized, it returns
        /// input_Property unchanged, so callers always pass the current value as the default.
        /// </summary>
        public object GetLayout(string _Property, object input_Property, string _Namespace)
        {
            string Filename = "";
            Filename = bradavel.layout.foundation._Variables.static_LayoutFilenamePrefix + _Namespace + bradavel.layout.foundation._Variables.static_LayoutFilenameSuffix;

            string LayoutFilePath = bradavel.foundation._Variables.static_ExecutablePath + Filename;

            // A missing layout file is not an error: lookup is skipped and the caller's fallback
            // value is returned.
            if (File.Exists(LayoutFilePath) == true)
            {
                // The shared DataSet may still be null if neither Reload nor an earlier lookup has
                // run.
                if (bradavel.layout.foundation._Variables.static_DataSetLayouts == null)
                {
                    bradavel.layout.foundation._Variables.static_DataSetLayouts = new DataSet();
                }

                // An empty cache means this is the first namespace loaded, so its table is added
                // and the view is always rebuilt.
                if (bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables.Count == 0)
                {
                    DataSet newDataSet = new DataSet();

                    newDataSet.ReadXml(LayoutFilePath);

                    // Copy is needed because a DataTable can belong to only one DataSet. Adding
                    // newDataSet.Tables[0] itself would throw, since it is still owned by the
                    // temporary set.
                    bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables.Add(newDataSet.Tables[0].Copy());

                    // The table is looked up by the namespace name, so the XML's first table must
                    // be named exactly like the namespace for the view to bind to it.
                    bradavel.layout.foundation._Variables.static_DataViewLayouts = new DataView(bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables[_Namespace]);
                }
                else
                {
                    // When the cache already holds other namespaces, this namespace's file is read
                    // only if no table with its name is present yet. Each namespace is therefore
                    // read from disk once, until Reload clears the cache.
                    if (bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables.IndexOf(_Namespace) == -1)
                    {
                        DataSet newDataSet = new DataSet();

                        newDataSet.ReadXml(LayoutFilePath);

                        bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables.Add(newDataSet.Tables[0].Copy());
                    }

                    // The shared view is rebuilt only when it is unbound or points at another
                    // namespace's table. Repeated lookups in one namespace reuse the same view and
                    // change only its filter.
                    if (bradavel.layout.foundation._Variables.static_DataViewLayouts.Table == null || bradavel.layout.foundation._Variables.static_DataViewLayouts.Table.TableName != _Namespace)
                    {
                        bradavel.layout.foundation._Variables.static_DataViewLayouts = new DataView(bradavel.layout.foundation._Variables.static_DataSetLayouts.Tables[_Namespace]);
                    }
                }

                // Single quotes are doubled so that the name stays one string literal in the
                // filter expression: a property O'Name becomes Property = 'O''Name'. A null
                // property becomes an empty string. The filter stays on the shared view after the
                // call returns.
                bradavel.layout.foundation._Variables.static_DataViewLayouts.RowFilter = "Property = '" + (_Property ?? "").Replace("'", "''") + "'";

                // Exactly one matching row is required. Zero matches or duplicate rows for the
                // same property both fall through to the fallback. The Type strings compared below
                // are matched exactly and case-sensitively, so "int" or "Float" would not match.
                if (bradavel.layout.foundation._Variables.static_DataViewLayouts.Count == 1)
                {
                    // Colors
                    if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "Color")
                    {
                        // "Transparent" is handled by name before the general conversion.
                        if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Transparent")
                        {
                            return Color.Transparent;
                        }
                        else
                        {
                            // ColorTranslator.FromHtml accepts "#RRGGBB" strings and named colors,
                            // so "#FF0000" gives red. A string it cannot parse throws rather than
                            // returning the fallback.
                            return ColorTranslator.FromHtml(bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString());
                        }
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "String")
                    {
                        return bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString();
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "Int")
                    {
                        // Convert.ToInt32 throws FormatException on non-numeric text such as
                        // "12px". A bad value does not fall back to input_Property.
                        return Convert.ToInt32(bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString());
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "Boolean")
                    {
                        // Convert.ToBoolean on a string accepts "True" or "false" in any case, but
                        // "1" or "yes" throw FormatException.
                        return Convert.ToBoolean(bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString());
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "float")
                    {
                        // float.Parse uses the current culture, so "1.5" parses as 1.5 under a
                        // culture with a period decimal separator and fails or misreads under one
                        // that uses a comma.
                        return float.Parse(bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString());
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "System.Windows.Forms.BorderStyle")
                    {
                        // Enum values must be written as the fully qualified member name, for
                        // example "System.Windows.Forms.BorderStyle.None". Any other spelling
                        // matches no branch and falls through to input_Property.
                        if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.BorderStyle.None")
                        {
                            return System.Windows.Forms.BorderStyle.None;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.BorderStyle.FixedSingle")
                        {
                            return System.Windows.Forms.BorderStyle.FixedSingle;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.BorderStyle.Fixed3D")
                        {
                            return System.Windows.Forms.BorderStyle.Fixed3D;
                        }
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "System.Windows.Forms.FlatStyle")
                    {
                        if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.FlatStyle.Flat")
                        {
                            return System.Windows.Forms.FlatStyle.Flat;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.FlatStyle.Popup")
                        {
                            return System.Windows.Forms.FlatStyle.Popup;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.FlatStyle.Standard")
                        {
                            return System.Windows.Forms.FlatStyle.Standard;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "System.Windows.Forms.FlatStyle.System")
                        {
                            return System.Windows.Forms.FlatStyle.System;
                        }
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "Infragistics.Win.UIElementBorderStyle")
                    {
                        // Each Infragistics border style is matched by its full qualified name
                        // string. A value not listed here returns the fallback, so adding a new
                        // style needs a new branch.
                        if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Dashed")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Dashed;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Default")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Default;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Dotted")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Dotted;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Etched")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Etched;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Inset")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Inset;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.InsetSoft")
                        {
                            return Infragistics.Win.UIElementBorderStyle.InsetSoft;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.None")
                        {
                            return Infragistics.Win.UIElementBorderStyle.None;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Raised")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Raised;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.RaisedSoft")
                        {
                            return Infragistics.Win.UIElementBorderStyle.RaisedSoft;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Rounded1")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Rounded1;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Rounded1Etched")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Rounded1Etched;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Rounded3")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Rounded3;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Rounded4")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Rounded4;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Rounded4Thick")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Rounded4Thick;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.Solid")
                        {
                            return Infragistics.Win.UIElementBorderStyle.Solid;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.TwoColor")
                        {
                            return Infragistics.Win.UIElementBorderStyle.TwoColor;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UIElementBorderStyle.WindowsVista")
                        {
                            return Infragistics.Win.UIElementBorderStyle.WindowsVista;
                        }
                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle")
                    {
                        // Same pattern for grid row-selector header styles: the exact qualified
                        // name maps to the enum member, and anything else falls through to the
                        // fallback.
                        if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton")
                        {
                            return Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButton;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButtonFixedSize")
                        {
                            return Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ColumnChooserButtonFixedSize;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.Default")
                        {
                            return Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.Default;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ExtendFirstColumn")
                        {
                            return Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ExtendFirstColumn;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.None")
                        {
                            return Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.None;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement")
                        {
                            return Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
                        }

                    }
                    else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Type"].ToString() == "Infragistics.Win.HeaderStyle")
                    {
                        if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.HeaderStyle.Default")
                        {
                            return Infragistics.Win.HeaderStyle.Default;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.HeaderStyle.Standard")
                        {
                            return Infragistics.Win.HeaderStyle.Standard;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.HeaderStyle.WindowsVista")
                        {
                            return Infragistics.Win.HeaderStyle.WindowsVista;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.HeaderStyle.WindowsXPCommand")
                        {
                            return Infragistics.Win.HeaderStyle.WindowsXPCommand;
                        }
                        else if (bradavel.layout.foundation._Variables.static_DataViewLayouts[0]["Value"].ToString() == "Infragistics.Win.HeaderStyle.XPThemed")
                        {
                            return Infragistics.Win.HeaderStyle.XPThemed;
                        }
                    }
                }
            }

            // Reached when the file is missing, the match count is not one, the Type is unknown,
            // or an enum value string is unrecognized.
            return input_Property;
        }

        /// <summary>
        /// Rebuilds a control's Font from layout keys named after _ControlName, such as
        /// "btnOk.Font.Bold", using the control's current font parts as defaults. The Font cannot
        /// be changed in place, so each of the eight bold, italic and underline combinations
        /// creates a new Font with the matching FontStyle flags. Any other flag on the current
        /// font, such as Strikeout, is not carried over.
        /// </summary>
        public void SetFont(object _Control, string _ControlName, string _Namespace)
        {
            // The argument must be a Control. Any other object throws InvalidCastException here.
            Control formControl = (Control)_Control;

            // The result is unboxed to bool, so a stored row for a style key must have Type
            // "Boolean". A "String" row would return a string and the cast would throw.
            if ((bool)GetLayout(_ControlName + ".Font.Bold", formControl.Font.Bold, _Namespace) == true)
            {
                if ((bool)GetLayout(_ControlName + ".Font.Italic", formControl.Font.Italic, _Namespace) == true)
                {
                    if ((bool)GetLayout(_ControlName + ".Font.Underline", formControl.Font.Underline, _Namespace) == true)
                    {
                        // Size is passed through ToString and then float.Parse, so a stored float
                        // or a "String" row both work, as long as the text parses in the current
                        // culture. With Bold, Italic and Underline rows all "true", the result is
                        // Name, Size and all three styles.
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Bold | FontStyle.Italic | FontStyle.Underline);
                    }
                    else
                    {
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Bold | FontStyle.Italic);
                    }
                }
                else
                {
                    if ((bool)GetLayout(_ControlName + ".Font.Underline", formControl.Font.Underline, _Namespace) == true)
                    {
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Bold | FontStyle.Underline);
                    }
                    else
                    {
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Bold);
                    }
                }
            }
            else
            {
                if ((bool)GetLayout(_ControlName + ".Font.Italic", formControl.Font.Italic, _Namespace) == true)
                {
                    if ((bool)GetLayout(_ControlName + ".Font.Underline", formControl.Font.Underline, _Namespace) == true)
                    {
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Italic | FontStyle.Underline);
                    }
                    else
                    {
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Italic);
                    }
                }
                else
                {
                    if ((bool)GetLayout(_ControlName + ".Font.Underline", formControl.Font.Underline, _Namespace) == true)
                    {
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())), FontStyle.Underline);
                    }
                    else
                    {
                        // Reached when none of the three styles are set, so the Font is built with
                        // the regular style.
                        formControl.Font = new System.Drawing.Font(GetLayout(_ControlName + ".Font.Name", formControl.Font.Name, _Namespace).ToString(), float.Parse((GetLayout(_ControlName + ".Font.Size", formControl.Font.Size, _Namespace).ToString())));
                    }
                }
            }
        }

        /// <summary>
        /// Applies layout keys such as "grid.FontData.Bold" to an Infragistics Appearance's
        /// FontData. Unlike the Control overload, it sets each font part in place, and a part with
        /// no matching layout row keeps its current value.
        /// </summary>
        public void SetFont(ref Infragistics.Win.Appearance _Appearance, string _ControlName, string _Namespace)
        {
            // GetLayout returns the fallback unchanged, and ToString on a null fallback would
            // throw NullReferenceException, so a null font name is replaced with "Arial" before
            // the lookup.
            if (_Appearance.FontData.Name == null)
            {
                _Appearance.FontData.Name = "Arial";
            }

            _Appearance.FontData.Name = GetLayout(_ControlName + ".FontData.Name", _Appearance.FontData.Name, _Namespace).ToString();
            // The size round-trips through a string, so a stored "String" or "float" row, or the
            // current float value, are all accepted when they parse in the current culture.
            _Appearance.FontData.SizeInPoints = float.Parse(GetLayout(_ControlName + ".FontData.SizeInPoints", _Appearance.FontData.SizeInPoints, _Namespace).ToString());

            // The fallback is a DefaultableBoolean whose ToString is "Default", "True" or "False".
            // A "Boolean" row yields "True" or "False", and a "String" row can also supply
            // "Default". Any other text matches no case and leaves the property as it was.
            switch (GetLayout(_ControlName + ".FontData.Bold", _Appearance.FontData.Bold, _Namespace).ToString())
            {
                case "Default":
                    _Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.Default;
                    break;
                case "True":
                    _Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
                    break;
                case "False":
                    _Appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.False;
                    break;
            }

            switch (GetLayout(_ControlName + ".FontData.Italic", _Appearance.FontData.Italic, _Namespace).ToString())
            {
                case "Default":
                    _Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.Default;
                    break;
                case "True":
                    _Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.True;
                    break;
                case "False":
                    _Appearance.FontData.Italic = Infragistics.Win.DefaultableBoolean.False;
                    break;
            }

            switch (GetLayout(_ControlName + ".FontData.Underline", _Appearance.FontData.Underline, _Namespace).ToString())
            {
                case "Default":
                    _Appearance.FontData.Underline = Infragistics.Win.DefaultableBoolean.Default;
                    break;
                case "True":
                    _Appearance.FontData.Underline = Infragistics.Win.DefaultableBoolean.True;
                    break;
                case "False":
                    _Appearance.FontData.Underline = Infragistics.Win.DefaultableBoolean.False;
                    break;
            }
        }

        /// <summary>
        /// Sizes and places a form before it is shown, using saved values read from _clsSettings
        /// under keys such as _RegistryFormName + ".Top". _RegistryFormResize chooses whether saved
        /// values are used. _DoCenterForm chooses whether the form is centered over _Parent.
        /// Without saved values, sizable forms get a default size of 500 by 300.
        /// </summary>
        public void ResizeForm(object _Form, string _RegistryFormName, bool _RegistryFormResize, bool _DoCenterForm, ref Form _Parent, ref clsSettings _clsSettings)
        {
            // The argument must be a Form. Any other object throws InvalidCastException.
            Form Form = (Form)_Form;

            // Saved geometry is used only when the caller asks for it. Otherwise only centering or
            // a manual start position is applied.
            if (_RegistryFormResize == true)
            {
                if (_DoCenterForm == false)
                {
                    if (Form.StartPosition != FormStartPosition.CenterParent)
                    {
                        // An empty saved Top marks a form that has no saved geometry yet. When Top
                        // is present, Left, Height and Width are also expected to hold integer
                        // strings, because Convert.ToInt32 throws on empty or non-numeric text.
                        if (_clsSettings.GetSetting("string", _RegistryFormName + ".Top").ToString() != "")
                        {
                            // A saved "1" maximizes the form and skips the saved bounds. Any other
                            // value restores the four saved numbers.
                            if (_clsSettings.GetSetting("string", _RegistryFormName + ".IsMaximized").ToString() == "1")
                            {
                                Form.WindowState = FormWindowState.Maximized;
                            }
                            else
                            {
                                Form.Top = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Top"));
                                Form.Left = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Left"));
                                Form.Height = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Height"));
                                Form.Width = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Width"));
                            }
                        }
                        else
                        {
                            // Only sizable forms receive the default bounds of Left 50, Top 50,
                            // width 500 and height 300. Fixed-border forms keep their designed
                            // size and position.
                            if (Form.FormBorderStyle == FormBorderStyle.Sizable || Form.FormBorderStyle == FormBorderStyle.SizableToolWindow)
                            {
                                Form.Top = 50;
                                Form.Left = 50;
                                Form.Height = 300;
                                Form.Width = 500;
                            }
                        }
                    }
                    else
                    {
                        // For a CenterParent form only the size is restored, keyed on a non-empty
                        // saved Height. Position is then computed below instead of being restored.
                        if (_clsSettings.GetSetting("string", _RegistryFormName + ".Height").ToString() != "")
                        {
                            Form.Height = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Height"));
                            Form.Width = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Width"));
                        }
                        else
                        {
                            if (Form.FormBorderStyle == FormBorderStyle.Sizable || Form.FormBorderStyle == FormBorderStyle.SizableToolWindow)
                            {
                                Form.Height = 300;
                                Form.Width = 500;
                            }
                        }
                        // The form is centered over the first available reference: its MdiParent,
                        // then its Parent control, then the _Parent argument. Each case centers
                        // only when the form is smaller than that reference in both height and
                        // width.
                        if (Form.MdiParent != null)
                        {
                            if (Form.Height < Form.MdiParent.Height && Form.Width < Form.MdiParent.Width)
                            {
                                // Centering uses integer division, so a parent with Left 100 and
                                // Width 800 and a form 500 wide gives Left = 100 + (400 - 250) =
                                // 250. An odd width such as 501 halves to 250.
                                Form.Left = Form.MdiParent.Left + (Form.MdiParent.Width / 2 - Form.Width / 2);
                                Form.Top = Form.MdiParent.Top + (Form.MdiParent.Height / 2 - Form.Height / 2);
                            }
                        }
                        else
                        {
                            if (Form.Parent != null)
                            {
                                if (Form.Height < Form.Parent.Height && Form.Width < Form.Parent.Width)
                                {
                                    Form.Left = Form.Parent.Left + (Form.Parent.Width / 2 - Form.Width / 2);
                                    Form.Top = Form.Parent.Top + (Form.Parent.Height / 2 - Form.Height / 2);
                                }
                            }
                            else
                            {
                                if (_Parent != null)
                                {
                                    if (Form.Height < _Parent.Height && Form.Width < _Parent.Width)
                                    {
                                        Form.Left = _Parent.Left + (_Parent.Width / 2 - Form.Width / 2);
                                        Form.Top = _Parent.Top + (_Parent.Height / 2 - Form.Height / 2);
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // With centering requested, nothing happens when _Parent is null. Otherwise
                    // the saved size is restored if present, and the form is centered with no size
                    // comparison, so a larger form gets a negative offset from the parent.
                    if (_Parent != null)
                    {
                        if (_clsSettings.GetSetting("string", _RegistryFormName + ".Height").ToString() != "")
                        {
                            Form.Height = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Height"));
                            Form.Width = Convert.ToInt32(_clsSettings.GetSetting("string", _RegistryFormName + ".Width"));
                        }
                        // An MDI child's Left and Top are relative to its MDI container, so the
                        // screen position of its client origin comes from PointToScreen(0, 0)
                        // instead.
                        if (_Parent.IsMdiChild == true)
                        {
                            Form.Left = _Parent.PointToScreen(new Point(0, 0)).X + (_Parent.Width / 2 - Form.Width / 2);
                            Form.Top = _Parent.PointToScreen(new Point(0, 0)).Y + (_Parent.Height / 2 - Form.Height / 2);
                        }
                        else
                        {
                            Form.Left = _Parent.Left + (_Parent.Width / 2 - Form.Width / 2);
                            Form.Top = _Parent.Top + (_Parent.Height / 2 - Form.Height / 2);
                        }
                    }
                }
            }
            else
            {
                // Saved geometry is not used on this path. Only centering or a manual start
                // position is applied.
                if (_DoCenterForm == true)
                {
                    if (_Parent == null)
                    {
                        // With no parent to measure against, Windows Forms is left to center the
                        // form on the screen when it is shown.
                        Form.StartPosition = FormStartPosition.CenterScreen;
                    }
                    else
                    {
                        // Both this branch and the one below apply the same centering formula. A
                        // form wider than its parent, for example 600 wide over a 400 wide parent,
                        // gets Left = parent Left - 100.
                        if (Form.Height < _Parent.Height && Form.Width < _Parent.Width)
                        {
                            if (_Parent.IsMdiChild == true)
                            {
                                Form.Left = _Parent.PointToScreen(new Point(0, 0)).X + (_Parent.Width / 2 - Form.Width / 2);
                                Form.Top = _Parent.PointToScreen(new Point(0, 0)).Y + (_Parent.Height / 2 - Form.Height / 2);
                            }
                            else
                            {
                                Form.Left = _Parent.Left + (_Parent.Width / 2 - Form.Width / 2);
                                Form.Top = _Parent.Top + (_Parent.Height / 2 - Form.Height / 2);
                            }
                        }
                        else
                        {
                            if (_Parent.IsMdiChild == true)
                            {
                                Form.Left = _Parent.PointToScreen(new Point(0, 0)).X + (_Parent.Width / 2 - Form.Width / 2);
                                Form.Top = _Parent.PointToScreen(new Point(0, 0)).Y + (_Parent.Height / 2 - Form.Height / 2);
                            }
                            else
                            {
                                Form.Left = _Parent.Left + (_Parent.Width / 2 - Form.Width / 2);
                                Form.Top = _Parent.Top + (_Parent.Height / 2 - Form.Height / 2);
                            }
                        }
                    }
                }
                else
                {
                    // Manual makes the form open at its own Location property instead of a
                    // position chosen by Windows Forms.
                    Form.StartPosition = FormStartPosition.Manual;
                }
            }
        }

        #endregion

    }
}
