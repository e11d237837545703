// using ---
using System;
using System.IO;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;
using Infragistics;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using bradavel.foundation;
using bradavel.foundation.settings;
using bradavel.windows;
using bradavel.windows.forms;
using bradavel.windows.forms.foundation;
using bradavel.windows.controls;
using bradavel.windows.controls.grids;
using bradavel.windows.controls.grids.foundation;
using bradavel.windows.controls.buttons;
using bradavel.windows.controls.editors;
using bradavel.windows.controls.labels;
using bradavel.windows.messaging;
using bradavel.languages;
using bradavel.languages.foundation;
using bradavel.languages.data;
using bradavel.languages.data.template;
using bradavel.users.windows.login;
using bradavel.layout;
using bradavel.layout.windows;
using bradavel.resources;


namespace bradavel.languages.forms {
    //##########################################################################
    /// <summary>
    /// Form class.
    /// </summary>
    public class frmStart : bradavel . windows . forms . foundation . frmStandard {
        //======================================================================
        // custom declarations
        //======================================================================

        #region custom declarations

        // private private_clsLanguages ..........................................
        private bradavel.languages.foundation.clsLanguages private_clsLanguages =
            new bradavel.languages.foundation.clsLanguages();

        // private private_clsLayout ..............................................
        private bradavel.layout.windows.clsLayout private_clsLayout = new bradavel.layout.windows.clsLayout();

        // private private_clsSettings ............................................
        private bradavel.foundation.settings.clsSettings private_clsSettings = new bradavel.foundation.settings.clsSettings();

        // private private_IsLoaded
        private bool private_IsLoaded = false;

        // private private_DataSet ................................................
        private DataSet private_DataSet = new DataSet();

        // private private_PathFile
        private string private_PathFile = "";

        // private private_HasChanges
        private bool private_HasChanges = false;
		

        #endregion  // --- custom declarations ---

        //======================================================================
        // frmStart
        //----------------------------------------------------------------------
        /// <summary>
        /// Initialize an instance of the frmStart Class.
        /// </summary>
        //----------------------------------------------------------------------
        public frmStart() {
            // --- method
            // initialize controls
            this.InitializeComponent();

            // register events
            this . ctlButton_Left . Click += new EventHandler( this . ctlButton_Left_Click );
            // Clicking a key loads its texts through CellClick (wired in InitializeComponent).
            // SelectionChanged does the same, so moving the selection with the keyboard or from
            // code also refreshes the texts grid.
            this . ctlButton_Right . Click += new EventHandler( this . ctlButton_Right_Click );
            // The texts grid is bound to a copy of the data (see Load_ctlGridDataTable_Texts).
            // AfterCellUpdate is the only route by which an edit made in the grid reaches
            // private_DataSet and marks the form as changed.
            this . ctlGridDataTable_Texts . AfterCellUpdate += new CellEventHandler( this . ctlGridDataTable_Texts_AfterCellUpdate );
            this . ctlDataGridView_Keys . SelectionChanged += new EventHandler( this . ctlDataGridView_Keys_SelectionChanged );
            // Each resize recomputes the row heights of the texts grid, so each culture row keeps
            // about an equal share of the grid's height.
            this . Resize += new EventHandler( this . frmStart_Resize );
        }

        //======================================================================
        // frmStart_Load
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after form has been loaded. 
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void frmStart_Load( object sender , EventArgs e ) {
            // --- event
            try {
                // settings
                if( this . input_WithSetTexts ) {
                    // call method
                    this . SetTexts();
                }// if_--- method

                // Cursor --------------------------------------------------
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                // wait
                this . WaitStart( this . private_clsLanguages . GetText( "global.Wait" , bradavel.foundation._Variables.static_LanguageNamespace , "waiting" ) );

                // call method 
                this . SetLayout();
            }
            catch( Exception exception ) {
                // frmStart_Load calls WaitStart and frmStart_Shown calls WaitStop, so the wait
                // indicator stays up from load until the form first shows. If this block throws,
                // Shown still runs and stops it.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // frmStart_Shown
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after the form is shown for the first time.
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void frmStart_Shown( object sender , EventArgs e ) {
            // --- event
            try {
                // LanguageChanged and ContextSwitched are static events. A subscription from this
                // form stays alive until frmStart_FormClosing removes it, so adding and removing
                // must stay paired under the same runtime check.
                if( bradavel . windows . _Variables . static_IsRuntime ) {
                    // register events
                    bradavel . languages . foundation . clsLanguages . LanguageChanged += new bradavel . languages . foundation . clsLanguages . clsLanguages_LanguageChanged_EventHandler( this . clsLanguages_LanguageChanged );
                    // The handler's body is empty, so a context switch currently leaves this form
                    // unchanged.
                    bradavel . users . windows . login . clsLogin . ContextSwitched += new bradavel . users . windows . login . clsLogin . clsLogin_ContextSwitched_EventHandler( this . clsLogin_ContextSwitched );
                } // if

                // settings
                if( ( ( string ) this . private_clsSettings . GetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".ctlTextBox_PathFile.Text" ) ) . ToString() != "" ) {
                    // set Textbox
                    this . ctlTextBox_PathFile . Text = ( ( string ) this . private_clsSettings . GetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".ctlTextBox_PathFile.Text" ) ) . ToString();
                }// if_settings
                else {
                    // open dialog
                    this . cltButton_ctlTextBox_PathFile_Click( null , null );
                }

                // settings
                if( ( ( string ) this . private_clsSettings . GetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".splitContainer_Languages.SplitterDistance" ) ) . ToString() != "" ) {
                    // This runs before private_IsLoaded is set, so the SplitterMoved raised by
                    // restoring the value does not store it again. A stored value that is not a
                    // whole number or does not fit the container is ignored.
                    try {
                        // The stored value is a string, so it is converted here. For example,
                        // "300" restores a left panel 300 pixels wide.
                        this . splitContainer_Languages . SplitterDistance = Convert . ToInt32( ( ( string ) this . private_clsSettings . GetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".splitContainer_Languages.SplitterDistance" ) ) . ToString() );
                    }
                    catch( Exception ) {
                    }
                }// if_settings

                // wait
                this . WaitStop();

                // Cursor --------------------------------------------------
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

                // set boolean
                this . private_IsLoaded = true;
            }
            catch( Exception exception ) {
                // private_IsLoaded is set only at the end of the try block. If an earlier step
                // throws, the flag stays false and later splitter moves are not stored.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // frmStart_FormClosing
        //----------------------------------------------------------------------
        /// <summary>
        /// Event when form is closing. 
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void frmStart_FormClosing( object sender , FormClosingEventArgs e ) {
            // --- event
            try {
                // A delegate built from the same method on the same instance compares equal to the
                // one added in frmStart_Shown, so -= removes that subscription.
                if( bradavel . windows . _Variables . static_IsRuntime ) { 
                    // unregister events
                    bradavel . languages . foundation . clsLanguages . LanguageChanged -= new bradavel . languages . foundation . clsLanguages . clsLanguages_LanguageChanged_EventHandler( this . clsLanguages_LanguageChanged );
                    // This must match the condition used when subscribing. Otherwise the static
                    // event would keep calling a closed form.
                    bradavel . users . windows . login . clsLogin . ContextSwitched -= new bradavel . users . windows . login . clsLogin . clsLogin_ContextSwitched_EventHandler( this . clsLogin_ContextSwitched );
                }// if

            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }

        }

        //======================================================================
        // frmStart_Resize
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after form has been resized. 
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void frmStart_Resize( object sender , EventArgs e ) {
            // --- event
            try {
                // The grid has no DataSource until a key's texts have been loaded, and it loses it
                // again when the chosen file does not exist. There are no rows to size in either
                // case.
                if( this . ctlGridDataTable_Texts . DataSource != null ) {
                    // Because division binds before subtraction, the height is (grid height /
                    // culture count) - 1. For example, 341 / 4 = 85 and 85 - 1 = 84 pixels per
                    // row. A culture count of zero throws, and the catch below shows the error.
                    foreach( UltraGridRow uctlGridDataTable_Texts_UltraGridRow in this . ctlGridDataTable_Texts.Rows ) { 
                        // Row                    
                        uctlGridDataTable_Texts_UltraGridRow . Height = this . ctlGridDataTable_Texts . Height / bradavel . languages . data . _Variables . static_CultureInfoCount - 1;
                    }// foreach

                }//if_Nothing

            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }

        }
		
        //----------------------------------------------------------------------
        // registered events
        //----------------------------------------------------------------------
        #region registered events


        //======================================================================
        #region events
        #region ctlButton_Left

        //======================================================================
        // ctlButton_Left_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Click ctlButton_Left 
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void ctlButton_Left_Click( object sender , EventArgs e ) {
            // --- event
            try {
                // This is the form's Save button (see SetTexts). It writes to the path in the box
                // whether or not anything changed. Save_DataSet shows its own errors and does not
                // rethrow; unsaved changes that it could not write keep the form open.
                this . Save_DataSet( this . ctlTextBox_PathFile . Text );
                if( this . private_HasChanges ) { return; }

                // create an instance of the clsStart class
                clsStart uclsStart = new clsStart();

                // call method
                uclsStart.Close();

                // close form
                this . Close();
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ctlButton_Left ---

        #region ctlButton_Right

        //======================================================================
        // ctlButton_Right_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Click ctlButton_Right 
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void ctlButton_Right_Click( object sender , EventArgs e ) {
            // --- event
            try {
                // private_PathFile holds the file that was last loaded. With no file loaded there
                // is nothing to save back, so the question is skipped and the form just closes.
                if( this . private_HasChanges && this . private_PathFile != "" ) {
                    // Answering No drops the edits; a failed save keeps the form open.
                    if( MessageBox.Show( this . private_clsLanguages . GetText( "frmStart.ctlTextBox_PathFile_TextChanged.private_HasChanges" , _Variables . static_LanguageNamespace , "Would you like to save the changes in current language file ?" ) + Environment.NewLine + this . private_PathFile , bradavel . foundation . _Variables . static_Product , MessageBoxButtons.YesNo , MessageBoxIcon.Question , MessageBoxDefaultButton.Button1 ) == System.Windows.Forms.DialogResult.Yes ) {
                        // This saves to the loaded file's path, not to the current text of the
                        // path box, whereas the Save and Left buttons use the box text.
                        this . Save_DataSet( this . private_PathFile );
                        if( this . private_HasChanges ) { return; }
                    }
                }

                // create an instance of the clsStart class
                clsStart uclsStart = new clsStart();

                // call method
                uclsStart.Close();

                // close form
                this . Close();
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ctlButton_Right ---

        #region clsLanguages

        //======================================================================
        // clsLanguages_LanguageChanged
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after a Language has been changed for this Form.
        /// </summary>
        //----------------------------------------------------------------------
        protected void clsLanguages_LanguageChanged() {
            // --- event
            try {
                // settings
                if( this . input_WithSetTexts ) {
                    // call method
                    this . SetTexts();
                }// if
            }
            catch( Exception exception ) {
                // Only the captions are re-translated. The key list and texts grid keep the data
                // they were showing.
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- clsLanguages ---

        #region clsLogin

        //======================================================================
        // clsLogin_ContextSwitched
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after Context has been switched. 
        /// </summary>
        //----------------------------------------------------------------------
        private void clsLogin_ContextSwitched() { 
            // --- event
            try {
            }
            catch( Exception exception ) {
                // Registered in frmStart_Shown only at runtime. The body is empty, so errors are
                // caught but none can arise.
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- clsLogin --- 

        #region ctlTextBox_PathFile

        //======================================================================
        // cltButton_ctlTextBox_PathFile_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Click cltButton_ctlTextBox_PathFile 
        /// </summary>
        //----------------------------------------------------------------------
        private void cltButton_ctlTextBox_PathFile_Click( object sender , EventArgs e ) { 
            // --- event
            try {
                // declare an OpenFileDialog
                OpenFileDialog uOpenFileDialog = new OpenFileDialog();

                // OpenFileDialog
                uOpenFileDialog . Title = this . private_clsLanguages . GetText( "frmStart.cltButton_ctlTextBox_PathFile_Click._OpenFileDialog.Title" , _Variables . static_LanguageNamespace , "Select XML language file" );
                uOpenFileDialog . Filter = "XML " + this . private_clsLanguages . GetText( "global.File" , bradavel . foundation . _Variables . static_LanguageNamespace , "File" ) + " (.xml|*.xml";
                // The dialog returns a single path, because ctlTextBox_PathFile holds exactly one
                // file.
                uOpenFileDialog . Multiselect = false;

                // settings
                if( ( ( string ) this . private_clsSettings . GetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".cltButton_ctlTextBox_PathFile_Click.path" ) ) . ToString() != "" ) {
                    // set InitialDirectory
                    uOpenFileDialog . InitialDirectory = ( ( string ) this . private_clsSettings . GetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".cltButton_ctlTextBox_PathFile_Click.path" ) ) . ToString();
                }// if_settings

                // If the dialog is cancelled, the path box is left alone, so no load happens and
                // TextChanged does not fire.
                if( uOpenFileDialog . ShowDialog() == System.Windows.Forms.DialogResult.OK ) {
                    // Only the folder of the chosen file is stored. It becomes InitialDirectory
                    // the next time this dialog opens, through the check above.
                    this . private_clsSettings . SetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".cltButton_ctlTextBox_PathFile_Click.path" , Path . GetDirectoryName( uOpenFileDialog . FileName ) );

                    // set Textbox
                    this . ctlTextBox_PathFile . Text = uOpenFileDialog . FileName;
                }// if
            }
            catch( Exception exception ) {
                // This method is also called directly from frmStart_Shown with null arguments when
                // no path was stored. It does not read sender or e, so that call is valid.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // ctlTextBox_PathFile_TextChanged
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after the Text of textbox ctlTextBox_PathFile has been changed.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlTextBox_PathFile_TextChanged( object sender , EventArgs e ) {
            // --- event
            try {
                // Edits to the file loaded before this text change are still pending.
                // private_PathFile still names that earlier file, because it is updated only at
                // the end of this method.
                if( this . private_HasChanges && this . private_PathFile != "" ) {
                    // This offers to write the pending edits to the file being left before the new
                    // file replaces the data set.
                    if( MessageBox.Show( this . private_clsLanguages . GetText( "frmStart.ctlTextBox_PathFile_TextChanged.private_HasChanges" , _Variables . static_LanguageNamespace , "Would you like to save the changes in current language file ?" ) + Environment.NewLine + this . private_PathFile , bradavel . foundation . _Variables . static_Product , MessageBoxButtons.YesNo , MessageBoxIcon.Question , MessageBoxDefaultButton.Button1 ) == System.Windows.Forms.DialogResult.Yes ) {
                        // The save goes to the previous file, private_PathFile, not to the new
                        // text in the box.
                        this . Save_DataSet( this . private_PathFile );
                    }// if
                    else {
                        // On No, SetLayout disables the Save button and restores its neutral
                        // colors. It does not clear private_HasChanges.
                        this . SetLayout();
                    }
                }

                // settings
                this . private_clsSettings . SetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".ctlTextBox_PathFile.Text" , this . ctlTextBox_PathFile . Text );

                // This runs on every text change, including each keystroke typed into the box.
                // Load_DataSet only reads when the path names an existing file; any other text
                // empties the data set and unbinds both grids.
                this . Load_DataSet( this . ctlTextBox_PathFile . Text );

                // The path is recorded only after loading, so that the prompt above and the Right
                // button refer to the file whose data is in memory.
                this . private_PathFile = this . ctlTextBox_PathFile . Text;
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
                        
        }

        #endregion  // --- ctlTextBox_PathFile ---

        #region ctlTextBox_SearchKeys

        //======================================================================
        // ctlTextBox_SearchKeys_TextChanged
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after the Text of textbox ctlTextBox_SearchKeys has been changed.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlTextBox_SearchKeys_TextChanged( object sender , EventArgs e ) {
            // --- event
            try {
                // There is no DataView to filter until Load_ctlDataGridView_Keys has bound one,
                // for example before any file is loaded.
                if( this . ctlDataGridView_Keys . DataSource != null ) { 
                    // Clearing the text removes the filter and shows every distinct key again.
                    if( this . ctlTextBox_SearchKeys . Text == "" ) { 
                        ( ( DataView ) this . ctlDataGridView_Keys.DataSource).RowFilter = "";
                    }// if_Search
                    else{
                        ( ( DataView ) this . ctlDataGridView_Keys.DataSource ).RowFilter = bradavel . languages . data . _Variables . static_attribute_File_Key + " LIKE '*" + this . ctlTextBox_SearchKeys . Text . Replace( "'" , "''" ) + "*'";

                        // The filter is a DataView LIKE pattern with a * wildcard on each side,
                        // and single quotes are doubled. For example, typing it's gives the key
                        // column LIKE '*it''s*', which matches any key containing it's.
                        if( ( ( DataView ) this . ctlDataGridView_Keys.DataSource ).Count > 0 ) { 
                            // The first match is selected, and CellClick is called directly so the
                            // texts grid loads that key without depending on a selection event.
                            // When nothing matches, the texts grid keeps its previous contents.
                            this . ctlDataGridView_Keys . Rows[0].Selected = true;

                            // method
                            this.ctlDataGridView_Keys_CellClick( null , null );
                        }

                    }// else
                }// if_Nothing
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ctlTextBox_SearchKeys ---

        #region ctlDataGridView_Keys

        //======================================================================
        // ctlDataGridView_Keys_CellClick
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after Cell has been clicked.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlDataGridView_Keys_CellClick( object sender , DataGridViewCellEventArgs e ) {
            // --- event
            try {
                // The arguments are ignored, which lets the search box and
                // Load_ctlDataGridView_Keys call this handler with nulls.
                if( this . ctlDataGridView_Keys . SelectedCells != null ) {
                    // With FullRowSelect, MultiSelect off and a single key column (set in
                    // SetLayout), the first selected cell is the selected key.
                    if( this . ctlDataGridView_Keys . SelectedCells.Count >0 ) { 
                        // The key's string value is passed on. An empty key makes
                        // Load_ctlGridDataTable_Texts do nothing.
                        this . Load_ctlGridDataTable_Texts( this . ctlDataGridView_Keys.SelectedCells[0].Value.ToString() );
                    }//if_SelectedCells
                }//if_Nothing
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // ctlDataGridView_Keys_SelectionChanged
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after Selction has been changed.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlDataGridView_Keys_SelectionChanged( object sender , EventArgs e ) {
            // --- event
            try {
                // This is the same lookup as CellClick. It runs whenever the selection moves,
                // including when code sets Rows[0].Selected.
                if( this . ctlDataGridView_Keys . SelectedCells != null ) {
                    if( this . ctlDataGridView_Keys . SelectedCells.Count >0 ) { 
                        this . Load_ctlGridDataTable_Texts( this . ctlDataGridView_Keys.SelectedCells[0].Value.ToString() );
                    }//if_SelectedCells
                }//if_Nothing
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ctlDataGridView_Keys ---

        #region ctlGridDataTable_Texts

        //======================================================================
        // ctlGridDataTable_Texts_AfterCellUpdate
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after Cell Update.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlGridDataTable_Texts_AfterCellUpdate( object sender , CellEventArgs e ) {
            // --- event
            try {
                // The edited row supplies all three values: culture, key and the new text. These
                // identify the matching row in private_DataSet, because the grid itself is bound
                // to a separate copy.
                this . Update_DataSet( e . Cell . Row . Cells[bradavel . languages . data . _Variables . static_attribute_File_CultureInfo].Value.ToString() , e . Cell . Row . Cells[bradavel . languages . data . _Variables . static_attribute_File_Key].Value.ToString() , e . Cell . Row . Cells[bradavel . languages . data . _Variables . static_attribute_File_Text].Value.ToString() );
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // ctlGridDataTable_Texts_InitializeLayout
        //----------------------------------------------------------------------
        /// <summary>
        /// Event InitializeLayout.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlGridDataTable_Texts_InitializeLayout( object sender , InitializeLayoutEventArgs e ) {
            // --- event
            try {
            }
            catch( Exception exception ) {
                // The band and column layout is applied in Load_ctlGridDataTable_Texts after
                // Load() instead of here, so this handler stays empty.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // ctlGridDataTable_Texts_InitializeRow
        //----------------------------------------------------------------------
        /// <summary>
        /// Event InitializeRow.
        /// </summary>
        //----------------------------------------------------------------------
        private void ctlGridDataTable_Texts_InitializeRow( object sender , InitializeRowEventArgs e ) {
            // --- event
            try {
                // set back colors
                e . Row . Cells[bradavel . languages . data . _Variables . static_attribute_File_Text].Appearance.BackColor = Color . LightGreen;
                // The text column is painted green with black lettering, which marks it as the
                // editable column. The culture and description columns are left select-only.
                e . Row . Cells[bradavel . languages . data . _Variables . static_attribute_File_Text].Appearance.ForeColor = Color . Black;

                // This uses the same row height formula as frmStart_Resize, applied as each row is
                // created. For example, a 341 pixel grid with 4 cultures gives rows of 84 pixels.
                e . Row . Height = this . ctlGridDataTable_Texts . Height / bradavel . languages . data . _Variables . static_CultureInfoCount - 1;
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ctlGridDataTable_Texts ---

        #region splitContainer_Languages

        //======================================================================
        // splitContainer_Languages_SplitterMoved
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after splitter has been moved.
        /// </summary>
        //----------------------------------------------------------------------
        private void splitContainer_Languages_SplitterMoved( object sender , SplitterEventArgs e ) {
            // --- event
            try {
                // settings
                if( this . private_IsLoaded ) { 
                    // Stored as a string under a key made of the type's full name, the form name
                    // and the control, the same key that frmStart_Shown reads back.
                    this . private_clsSettings . SetSetting( "string" , this . GetType() . FullName + "." + this . Name + ".splitContainer_Languages.SplitterDistance" , this . splitContainer_Languages . SplitterDistance.ToString() );
                }
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- splitContainer_Languages ---

        #region ToolStripMenuItem_NewKey

        //======================================================================
        // ToolStripMenuItem_NewKey_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after menu item _Click.
        /// </summary>
        //----------------------------------------------------------------------
        private void ToolStripMenuItem_NewKey_Click( object sender , EventArgs e ) {
            // --- event
            try {  
                // declare an instance of the frmInput class
                frmInput ufrmInput = new frmInput();
                // frmInput is a separate dialog form. Centering and the parent are set so it opens
                // over this form.
                ufrmInput.input_Parent = this;
                ufrmInput.input_DoCenterForm = true;
                ufrmInput.input_Message = "";
                // The description text is fetched through clsLanguages in the form's current
                // language, with the English text as the fallback.
                ufrmInput.input_Description = this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_NewKey_Click.Input.Message" , _Variables . static_LanguageNamespace , "Enter the name of the new key" );

                // When a key is selected, its name is prefilled so a similar new key can be typed
                // by editing it.
                if( this . ctlDataGridView_Keys . SelectedCells.Count == 1 ) { 
                    ufrmInput.input_Text = this . ctlDataGridView_Keys .SelectedCells[0].Value.ToString(); 
                }

                // Nothing changes unless the dialog returns OK.
                if( ufrmInput.ShowDialog() == DialogResult.OK ) {

                    // DataViewRowState.CurrentRows leaves out deleted rows, and ToTable(true, key
                    // column) keeps one row per distinct key. The result is the list of keys that
                    // exist now, including unsaved ones.
                    DataView uDataView = new DataView( this . private_DataSet.Tables[0] , "" , "" , DataViewRowState.CurrentRows ).ToTable( true , bradavel . languages . data . _Variables . static_attribute_File_Key ).DefaultView;

                    // An exact-match filter with doubled quotes. A null result is treated as an
                    // empty name, so an empty key is only refused when one already exists.
                    uDataView.RowFilter = bradavel . languages . data . _Variables . static_attribute_File_Key + " = '" + ( ufrmInput.return_Text ?? "" ).Replace( "'" , "''" ) + "'";

                    // Zero matches means the name is free. For example, with keys "a" and "b",
                    // entering "b" shows the warning, while "c" creates the key.
                    if( uDataView.Count == 0 ) {
                        // The table and the new key name are handed to
                        // clsTemplate.InsertEmptyRows, which works directly on private_DataSet's
                        // first table.
                        new clsTemplate().InsertEmptyRows( this . private_DataSet.Tables[0] , ufrmInput.return_Text );

                        // This is the same "unsaved changes" marker that Update_DataSet and
                        // Save_DataSet use: the flag plus a green, enabled Save button.
                        this . private_HasChanges = true;
                        this . ctlButton_Save.BackColor = Color . LightGreen;
                        this . ctlButton_Save.ForeColor = Color . Black;
                        this . ctlButton_Save.Enabled = true;

                        // The key list is rebuilt so it includes the new key in sorted order.
                        this . Load_ctlDataGridView_Keys();

                        // Setting the search text raises ctlTextBox_SearchKeys_TextChanged. That
                        // filters the list down to the new key, selects it and loads its texts.
                        this . ctlTextBox_SearchKeys.Text = ufrmInput.return_Text;
                    }
                    else {
                        // Nothing is inserted when the name exists. The dialog closes, and the key
                        // list and selection stay as they were.
                        MessageBox.Show( this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_NewKey_Click.KeyExists" , _Variables . static_LanguageNamespace , "The key already exists !" ) , bradavel . foundation . _Variables . static_Product , MessageBoxButtons.OK , MessageBoxIcon.Warning );
                    }

                }

            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ToolStripMenuItem_NewKey ---

        #region ToolStripMenuItem_RenameKey

        //======================================================================
        // ToolStripMenuItem_RenameKey_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after menu item _Click.
        /// </summary>
        //----------------------------------------------------------------------
        private void ToolStripMenuItem_RenameKey_Click( object sender , EventArgs e ) {
            // --- event
            try {  
                // Renaming needs exactly one selected key cell. With no selection the menu item
                // does nothing.
                if( this . ctlDataGridView_Keys . SelectedCells.Count == 1 ) { 
                    // declare an instance of the frmInput class
                    frmInput ufrmInput = new frmInput();
                    ufrmInput.input_Parent = this;
                    ufrmInput.input_DoCenterForm = true;
                    ufrmInput.input_Message = "";
                    // The description is translated like the other captions, with an English
                    // fallback.
                    ufrmInput.input_Description = this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_RenameKey_Click.Input.Message" , _Variables . static_LanguageNamespace , "Enter the new name of the new key" );

                    if( this . ctlDataGridView_Keys . SelectedCells.Count == 1 ) { 
                        // The current name is prefilled so the user edits it instead of retyping
                        // it.
                        ufrmInput.input_Text = this . ctlDataGridView_Keys .SelectedCells[0].Value.ToString(); 
                    }

                    // Cancelling the dialog leaves the data untouched.
                    if( ufrmInput.ShowDialog() == DialogResult.OK ) {

                        // This builds the same distinct list of current keys as in the New key
                        // handler, so deleted keys can be reused as new names.
                        DataView udv = new DataView( this . private_DataSet.Tables[0] , "" , "" , DataViewRowState.CurrentRows ).ToTable( true , bradavel . languages . data . _Variables . static_attribute_File_Key ).DefaultView;

                        // Quotes in the new name are doubled so the filter expression stays valid.
                        // For example, o'clock becomes 'o''clock'.
                        udv.RowFilter = bradavel . languages . data . _Variables . static_attribute_File_Key + " = '" + ( ufrmInput.return_Text ?? "" ).Replace( "'" , "''" ) + "'";

                        // Entering the unchanged name counts as an existing key. For example,
                        // renaming "a" to "a" shows the warning and changes nothing.
                        if( udv.Count == 0 ) {
                            // Every row holding the old key, one per culture, is renamed. The loop
                            // walks the rows from the last index down to 0.
                            for( int u=this . private_DataSet.Tables[0].Rows.Count-1; u >= 0; u -- ) {
                                // Deleted rows are skipped because reading their current values
                                // throws in ADO.NET. The old name is read from the selected cell
                                // on every pass, which works because that grid is rebound only
                                // after the loop.
                                if( this . private_DataSet.Tables[0].Rows[u].RowState != DataRowState.Deleted && this . private_DataSet.Tables[0].Rows[u][bradavel . languages . data . _Variables . static_attribute_File_Key].ToString() == this . ctlDataGridView_Keys .SelectedCells[0].Value.ToString() ) {
                                    // The key column is changed in place, so each renamed row
                                    // keeps its culture, description and text.
                                    this . private_DataSet.Tables[0].Rows[u][bradavel . languages . data . _Variables . static_attribute_File_Key] = ufrmInput.return_Text;
                                }
                            }// for

                            // The rename exists only in memory until Save_DataSet writes the file,
                            // so the Save button is turned on.
                            this . private_HasChanges = true;
                            this . ctlButton_Save.BackColor = Color . LightGreen;
                            this . ctlButton_Save.ForeColor = Color . Black;
                            this . ctlButton_Save.Enabled = true;

                            // This rebinding selects the first key and reloads the texts grid.
                            this . Load_ctlDataGridView_Keys();

                            // Setting the search text filters the list to the renamed key and
                            // loads its texts, the same way as after adding a key.
                            this . ctlTextBox_SearchKeys.Text = ufrmInput.return_Text;
                        }
                        else {
                            // The warning uses its own translation key but the same fallback text
                            // as in the New key handler.
                            MessageBox.Show( this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_RenameKey_Click.KeyExists" , _Variables . static_LanguageNamespace , "The key already exists !" ) , bradavel . foundation . _Variables . static_Product , MessageBoxButtons.OK , MessageBoxIcon.Warning );
                        }
                    }
                }
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ToolStripMenuItem_RenameKey ---

        #region ToolStripMenuItem_DeleteKey

        //======================================================================
        // ToolStripMenuItem_DeleteKey_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Event after menu item _Click.
        /// </summary>
        //----------------------------------------------------------------------
        private void ToolStripMenuItem_DeleteKey_Click( object sender , EventArgs e ) {
            // --- event
            try {  
                // With one selected cell, that cell's value is the key to delete.
                if( this . ctlDataGridView_Keys . SelectedCells.Count == 1 ) { 
                    // The question shows the key name on its own line. The Yes button is the
                    // default.
                    if( MessageBox.Show( this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_DeleteKey_Click.Question" , _Variables . static_LanguageNamespace , "Are you sure you like to delete the selected key ?" ) + Environment.NewLine + this . ctlDataGridView_Keys .SelectedCells[0].Value.ToString() , bradavel . foundation . _Variables . static_Product , MessageBoxButtons.YesNo , MessageBoxIcon.Question , MessageBoxDefaultButton.Button1 ) == DialogResult.Yes ) { 
                        // The loop runs backwards because Delete on a row added since loading
                        // removes it from the collection at once. Walking down keeps the indices
                        // of the rows still to be visited valid.
                        for( int u=this . private_DataSet.Tables[0].Rows.Count-1; u >= 0; u -- ) {
                            // Rows that were already deleted are skipped, because reading their
                            // key would throw.
                            if( this . private_DataSet.Tables[0].Rows[u].RowState != DataRowState.Deleted && this . private_DataSet.Tables[0].Rows[u][bradavel . languages . data . _Variables . static_attribute_File_Key].ToString() == this . ctlDataGridView_Keys .SelectedCells[0].Value.ToString() ) {
                                // Loaded rows are only marked Deleted. CurrentRows views, and
                                // therefore the key list, leave them out from now on.
                                this . private_DataSet.Tables[0].Rows[u].Delete();
                            }
                        }// for

                        // The deletion reaches the file only after a save, so the unsaved-changes
                        // marker is set.
                        this . private_HasChanges = true;
                        this . ctlButton_Save.BackColor = Color . LightGreen;
                        this . ctlButton_Save.ForeColor = Color . Black;
                        this . ctlButton_Save.Enabled = true;

                        // After rebinding, the first remaining key is selected and its texts are
                        // shown. If no key remains, that selection throws, and the error is shown
                        // by Load_ctlDataGridView_Keys' catch.
                        this . Load_ctlDataGridView_Keys();
                    }
                }
            }
            catch( Exception exception ) {
                // Errors from the loop or the rebinding are reported here, and the form stays
                // open.
                clsMessaging.ShowError( exception , this );
            }
        }
		
        #endregion  // --- ToolStripMenuItem_DeleteKey ---

        #region ctlButton_Save

        //======================================================================
        // ctlButton_Save_Click
        //----------------------------------------------------------------------
        /// <summary>
        /// Click ctlButton_Save 
        /// </summary>
        /// <param name="sender">The sender of the event .</param>
        /// <param name="e">The event arguments.</param>
        //----------------------------------------------------------------------
        private void ctlButton_Save_Click( object sender , EventArgs e ) {
            // --- event
            try {
                // This writes to whatever path the box currently shows. The button is enabled only
                // while there are unsaved changes, because SetLayout and Save_DataSet disable it.
                this . Save_DataSet( this . ctlTextBox_PathFile . Text );
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion  // --- ctlButton_Save --- 

        #endregion  // --- events ---


        //======================================================================
        #region custom procedures
        #region form

        //======================================================================
        // SetLayout
        //----------------------------------------------------------------------
        /// <summary>
        /// Sets the layout.
        /// </summary>
        //----------------------------------------------------------------------
        protected void SetLayout() {
            // --- method
            try {
                // set layout class
                this . ctlTextBox_PathFile.SetLayout();

                // set layout class
                this . cltButton_ctlTextBox_PathFile.SetLayout();

                // set layout class
                this . ctlTextBox_SearchKeys.SetLayout();
                
                // set layout class
                this . ctlButton_Save.SetLayout();

                // Backcolor, Forecolor
                this . ctlButton_Save.BackColor = this . cltButton_ctlTextBox_PathFile.BackColor;
                // The Save button copies the browse button's colors as its "nothing to save" look.
                // Save_DataSet restores exactly these colors after writing.
                this . ctlButton_Save.ForeColor = this . cltButton_ctlTextBox_PathFile.ForeColor;
                // The button starts disabled. The first edit, added key, rename or delete enables
                // it.
                this . ctlButton_Save.Enabled = false;
                
                // set layout class
                this . ctlDataGridView_Keys.SetLayout();

                // settings
                this . ctlDataGridView_Keys.AllowUserToAddRows = false;
                // The key list is read-only to the user. Keys change only through the context menu
                // handlers, which keep every culture row of a key in step.
                this . ctlDataGridView_Keys.AllowUserToDeleteRows = false;
                this . ctlDataGridView_Keys.AllowUserToResizeColumns = false;
                this . ctlDataGridView_Keys.AllowUserToResizeRows = false;
                this . ctlDataGridView_Keys.BorderStyle = BorderStyle.None;
                this . ctlDataGridView_Keys.CellBorderStyle = DataGridViewCellBorderStyle.None;
                this . ctlDataGridView_Keys.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
                this . ctlDataGridView_Keys.ColumnHeadersVisible = false;
                // EditProgrammatically stops cells from being edited by typing, so a key cannot be
                // renamed in the list without updating its rows.
                this . ctlDataGridView_Keys.EditMode = DataGridViewEditMode.EditProgrammatically;
                // One selected row means SelectedCells[0] is always the key the menu handlers and
                // the texts grid work with.
                this . ctlDataGridView_Keys.MultiSelect = false;
                this . ctlDataGridView_Keys.RowHeadersVisible = false;
                this . ctlDataGridView_Keys.ScrollBars = ScrollBars.Vertical;
                // Clicking anywhere in a row selects that key's single cell.
                this . ctlDataGridView_Keys.SelectionMode = DataGridViewSelectionMode.FullRowSelect;

                // The grid background, lines and cells take the form's back color, so the list
                // blends into the form. White text is set so it reads on that color.
                this . ctlDataGridView_Keys.BackgroundColor = this . BackColor;
                this . ctlDataGridView_Keys.GridColor = this . BackColor;
                this . ctlDataGridView_Keys.DefaultCellStyle.BackColor = this . BackColor;
                this . ctlDataGridView_Keys.DefaultCellStyle.ForeColor = Color . White;
                // Keeping the selection's fore color white matches unchanged keys. Update_DataSet
                // sets red on an edited key's cell, and Save_DataSet resets it to white.
                this . ctlDataGridView_Keys.DefaultCellStyle.SelectionForeColor = Color . White;

                // set layout 
                this . ctlGridDataTable_Texts.SetLayout();
            }
            catch( Exception exception ) {
                // A layout error is reported without stopping the caller. frmStart_Load then
                // continues to the end of its try block.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // SetTexts
        //----------------------------------------------------------------------
        /// <summary>
        /// Locale (de,en, ..) sets the texts.
        /// </summary>
        //----------------------------------------------------------------------
        public void SetTexts() {
            // --- method
            // switch language
            // Form Captions ......................................................
            // set the caption
            try {
                // settings
                if ( _Variables . static_MDIContainer != null ) { 
                    // The window number is the count of open MDI children. GetUpperBound(0) of the
                    // children array plus one, so with 3 children the bound is 2 and the caption
                    // ends "(#3)".
                    this . Text = new clsStart().return_PlugInName +" "+ this . private_clsLanguages . GetText( "global.Version" , bradavel . foundation . _Variables . static_LanguageNamespace , "Version" ) + " " + _Variables . static_PlugInVersion + " (#" + Convert . ToString( Convert . ToInt32( ( ( System.Windows.Forms.Form ) _Variables . static_MDIContainer ) . MdiChildren . GetUpperBound( 0 ).ToString() ) + 1 ) + ")";
                }
                else {
                    // Without an MDI container the caption is the plug-in name, the translated
                    // word for version and the version number, with no window number.
                    this . Text = new clsStart().return_PlugInName +" "+ this . private_clsLanguages . GetText( "global.Version" , bradavel . foundation . _Variables . static_LanguageNamespace , "Version" ) + " " + _Variables . static_PlugInVersion; 
                }// else

                // set Texts
                this . ctlButton_Left . Text = this . private_clsLanguages . GetText( "global.Save" , bradavel . foundation . _Variables . static_LanguageNamespace , "Save" );
                // Left is the Save action and Right the Cancel action, which matches their Click
                // handlers: Left always writes, Right asks first.
                this . ctlButton_Right . Text = this . private_clsLanguages . GetText( "global.Cancel" , bradavel . foundation . _Variables . static_LanguageNamespace , "Cancel" );

                // set Texts
                this . ctlButton_Save . Text = this . private_clsLanguages . GetText( "global.Save" , bradavel . foundation . _Variables . static_LanguageNamespace , "Save" );


                // settings
                this . ToolStripMenuItem_NewKey.Text = this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_NewKey.Text" , _Variables . static_LanguageNamespace , "New key" );
                // The images come from the shared resources library and are set again with each
                // call, together with the translated texts.
                this . ToolStripMenuItem_NewKey.Image = bradavel . resources . images . medium . add_win_black_medium;

                // The rename item gets its translated caption here. The designer gave it only an
                // English default.
                this . ToolStripMenuItem_RenameKey.Text = this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_RenameKey.Text" , _Variables . static_LanguageNamespace , "Rename Key" );
                this . ToolStripMenuItem_RenameKey.Image = bradavel . resources . images . medium . refresh_win_black_medium;

                this . ToolStripMenuItem_DeleteKey.Text = this . private_clsLanguages . GetText( "frmStart.ToolStripMenuItem_DeleteKey.Text" , _Variables . static_LanguageNamespace , "Delete key" );
                // The delete item pairs its caption with the delete image. All three menu items
                // are refreshed whenever the language changes.
                this . ToolStripMenuItem_DeleteKey.Image = bradavel . resources . images . medium . delete_win_black_medium;
            }// try
            catch( Exception exception ) {
                // One failing lookup stops the remaining captions from being set, and the error is
                // shown.
                clsMessaging.ShowError( exception , this );
            }
        }

        #endregion

        #region DataSet

        //======================================================================
        // Load_DataSet
        //----------------------------------------------------------------------
        /// <summary>
        /// Loads the DataSet.
        /// </summary>
        //----------------------------------------------------------------------
        private void Load_DataSet( string _PathFile ) {
            // --- method
            try {
                // Only an existing file is read. Any other text, such as a half-typed path, takes
                // the else branch.
                if( File.Exists( _PathFile ) ) {
                    // Tables are removed before ReadXml so that the file's schema is inferred from
                    // scratch, rather than merged into the previous file's tables.
                    this . private_DataSet . Tables.Clear();
                    this . private_DataSet . Clear();

                    // ReadXml infers the tables and columns from the file. Every other method uses
                    // Tables[0] as the table holding culture, key, description and text.
                    this . private_DataSet . ReadXml( _PathFile );

                    // Binding the keys also selects the first key and loads its texts. If the file
                    // yields no tables, Tables[0] throws there, and that method's catch shows the
                    // error.
                    this . Load_ctlDataGridView_Keys();
                }// if
                else {
                    // For a path that does not exist, the data set is emptied in the same two
                    // steps as above.
                    this . private_DataSet . Tables.Clear();
                    this . private_DataSet . Clear();

                    // Both grids are unbound so they show nothing from the previous file.
                    // frmStart_Resize then skips row sizing.
                    this . ctlDataGridView_Keys . DataSource = null;
                    this . ctlGridDataTable_Texts . DataSource = null;
                }// else
            }
            catch( Exception exception ) {
                // If reading fails, the error is shown and the data set may be left empty.
                // private_PathFile is still updated by the caller.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // Update_DataSet
        //----------------------------------------------------------------------
        /// <summary>
        /// Updates the DataSet.
        /// </summary>
        //----------------------------------------------------------------------
        private void Update_DataSet( string _CultureInfo , string _Key , string _Text ) { 
            // --- method
            try {
                // loop rows
                foreach( DataRow uDataRow in this . private_DataSet.Tables[0].Rows ) {
                    // The row is matched on culture and key together. Rows marked Deleted are
                    // skipped, since reading their values would throw. If more than one row
                    // matches, every one gets the same text.
                    if( uDataRow.RowState != DataRowState.Deleted && uDataRow[bradavel . languages . data . _Variables . static_attribute_File_CultureInfo].ToString() == _CultureInfo && uDataRow[bradavel . languages . data . _Variables . static_attribute_File_Key].ToString() == _Key ) {
                        // set text
                        uDataRow[bradavel . languages . data . _Variables . static_attribute_File_Text] = _Text;

                        // Every write counts as a change, even when the new text equals the old.
                        // For example, confirming an unchanged cell still enables Save.
                        this . private_HasChanges = true;
                        this . ctlButton_Save.BackColor = Color . LightGreen;
                        this . ctlButton_Save.ForeColor = Color . Black;
                        this . ctlButton_Save.Enabled = true;

                        // The selected key is painted red, in both normal and selected state,
                        // until Save_DataSet repaints every key white. This shows which keys were
                        // edited since the last save.
                        this . ctlDataGridView_Keys.SelectedCells[0].Style.ForeColor = Color . Red;
                        this . ctlDataGridView_Keys.SelectedCells[0].Style.SelectionForeColor = Color . Red;
                    }// if

                }// foreach uDataRow
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // Save_DataSet
        //----------------------------------------------------------------------
        /// <summary>
        /// Save the DataSet.
        /// </summary>
        //----------------------------------------------------------------------
        private void Save_DataSet( string _PathFile ) {
            // --- method
            try {
                // If WriteXml throws, the lines below are skipped. private_HasChanges stays true
                // and the Save button stays enabled, which is what the Left and Right buttons
                // check.
                this . private_DataSet . WriteXml( _PathFile );

                // The marker is cleared only after a successful write. Rows are not committed, so
                // keys deleted earlier stay marked Deleted in memory.
                this . private_HasChanges = false;
                this . ctlButton_Save . BackColor = this . cltButton_ctlTextBox_PathFile.BackColor;
                this . ctlButton_Save . ForeColor = this . cltButton_ctlTextBox_PathFile.ForeColor;
                // The Save button goes back to the browse button's colors, the same look SetLayout
                // gives it.
                this . ctlButton_Save . Enabled = false;

                // Every key is repainted white, the default set in SetLayout, which clears the red
                // markers left by Update_DataSet.
                foreach( DataGridViewRow uDataGridView_Keys_DataGridViewRow in this . ctlDataGridView_Keys.Rows ) {
                     uDataGridView_Keys_DataGridViewRow . Cells[0].Style.ForeColor = Color . White;
                    uDataGridView_Keys_DataGridViewRow . Cells[0].Style.SelectionForeColor = Color . White;
                }
            }
            catch( Exception exception ) {
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // Load_ctlDataGridView_Keys
        //----------------------------------------------------------------------
        /// <summary>
        /// Load ctlDataGridView_Keys.
        /// </summary>
        //----------------------------------------------------------------------
        private void Load_ctlDataGridView_Keys() { 
            // --- method
            try {
                // The list shows one row per distinct key among rows that are not deleted. For
                // example, key "a" stored for four cultures appears once.
                DataView uDataView = new DataView( this . private_DataSet.Tables[0] , "" , "" , DataViewRowState.CurrentRows ).ToTable( true , bradavel . languages . data . _Variables . static_attribute_File_Key ).DefaultView;
                // Sorting the view by the key column lists keys alphabetically whatever their
                // order in the file.
                uDataView . Sort = bradavel . languages . data . _Variables . static_attribute_File_Key;
                // The grid is bound to the DataView, which ctlTextBox_SearchKeys_TextChanged later
                // casts back to set RowFilter.
                this . ctlDataGridView_Keys . DataSource = uDataView;
                // The single column is sized from the form's width rather than the panel's, so it
                // fills the left panel and runs past it. Horizontal scrolling is off in SetLayout.
                this . ctlDataGridView_Keys . Columns[0].Width = this . Width - 10;

                // The first key is selected so the texts grid is never left showing a key that has
                // disappeared. With no keys, Rows[0] throws and the catch below shows the error.
                this . ctlDataGridView_Keys . Rows[0].Selected = true;

                // method
                this.ctlDataGridView_Keys_CellClick( null , null );
            }
            catch( Exception exception ) {
                // Any error from building or binding the list ends here, and the list may be left
                // bound to the new view or to the old one.
                clsMessaging.ShowError( exception , this );
            }
        }

        //======================================================================
        // Load_ctlGridDataTable_Texts
        //----------------------------------------------------------------------
        /// <summary>
        /// Load ctlGridDataTable_Texts.
        /// </summary>
        //----------------------------------------------------------------------
        private void Load_ctlGridDataTable_Texts( string _Key ) { 
            // --- method
            try {
                // The key comes from the selected cell's value. An empty one leaves the texts grid
                // showing whatever it last had.
                if( _Key != "" ) { 
                    // declare an instance of the DataView class
                    DataView uDataView = new DataView( this . private_DataSet.Tables[0] );
 
                    // This is an exact-match filter with quotes doubled. A null key is turned into
                    // an empty string before Replace, so Replace never runs on null.
                    uDataView.RowFilter = bradavel . languages . data . _Variables . static_attribute_File_Key + " = '" + ( _Key ?? "" ).Replace( "'" , "''" ) + "'";

                    // Unbinding first makes the grid drop its current rows and layout before the
                    // new table is handed over.
                    this . ctlGridDataTable_Texts . DataSource = null;
                    // ToTable copies the filtered rows into a new DataTable. That is why cell
                    // edits have to be copied back through AfterCellUpdate and Update_DataSet.
                    this . ctlGridDataTable_Texts . input_DataTable = uDataView.ToTable();
                    this . ctlGridDataTable_Texts . input_AllowDelete = false;
                    this . ctlGridDataTable_Texts . input_AllowAddNew = false;
                    // Updating is allowed but adding and deleting are not. The set of culture rows
                    // per key is changed only through the key menu handlers.
                    this . ctlGridDataTable_Texts . input_AllowUpdate = true;
                    this . ctlGridDataTable_Texts . input_IDColumnHidden = false;
                    this . ctlGridDataTable_Texts . input_WithDataMerge = false;
                    this . ctlGridDataTable_Texts . input_WithRowSelectors = false;
                    this . ctlGridDataTable_Texts . input_WithAutoSizeColumns = true;
                    // Load is called after all the settings above, and SetLayout after Load, so
                    // the column tweaks below apply to the bands that Load builds.
                    this . ctlGridDataTable_Texts . Load();
                    this . ctlGridDataTable_Texts . SetLayout();

                    // Formatting
                    this . ctlGridDataTable_Texts . DisplayLayout . Override . CellAppearance . FontData . SizeInPoints = 10;

                    // Both the band header and the column headers are hidden, so only culture,
                    // description and text cells are visible.
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].HeaderVisible = false;

                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].ColHeadersVisible = false;

                    // The culture column can be selected but not edited, and Tab skips it. It is
                    // capped at 80 pixels.
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_CultureInfo].CellClickAction = CellClickAction.CellSelect;
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_CultureInfo].TabStop = false;
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_CultureInfo].MaxWidth = 80;

                    // The description column is read-only in the same way, with a cap of 160
                    // pixels. The remaining width goes to the text column.
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_Description].CellClickAction = CellClickAction.CellSelect;
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_Description].TabStop = false;
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_Description].MaxWidth = 160;

                    // Every row in this table shares the same key, so the key column is hidden. It
                    // is still present, because AfterCellUpdate reads it.
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_Key].Hidden = true;

                    // Multi-line cells let a text with line breaks be shown and edited within the
                    // tall rows set by InitializeRow.
                    this . ctlGridDataTable_Texts . DisplayLayout . Bands[0].Columns[bradavel . languages . data . _Variables . static_attribute_File_Text].CellMultiLine = Infragistics.Win.DefaultableBoolean.True;

                }// if_Nothing
            }
            catch( Exception exception ) {
                // If one of the expected columns is missing from the file, indexing it throws. The
                // error is shown, and the grid keeps the rows loaded so far.
                clsMessaging.ShowError( exception , this );
            }
        }


        #endregion

        #endregion

        #endregion  // --- registered events ---

        //----------------------------------------------------------------------
        // Designer generated code
        //----------------------------------------------------------------------

        #region Windows Form Designer generated code
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing ) { 
            // Only the managed components are disposed here, which covers the context menu created
            // with this container.
            if( disposing && (components != null) ) {
                components.Dispose() ;
            }
            // The base form disposes its controls, including the grids and text boxes.
            base.Dispose( disposing );
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {           
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.ctlTextBox_PathFile = new bradavel.windows.controls.editors.ctlTextBox();
            this.cltButton_ctlTextBox_PathFile = new bradavel.windows.controls.buttons.ctlButton();
            this.splitContainer_Languages = new System.Windows.Forms.SplitContainer();
            this.ctlDataGridView_Keys = new bradavel.windows.controls.grids.foundation.ctlDataGridView();
            this.contextMenuStrip_ctlDataGridView_Keys = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ToolStripMenuItem_NewKey = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripMenuItem_DeleteKey = new System.Windows.Forms.ToolStripMenuItem();
            this.ctlTextBox_SearchKeys = new bradavel.windows.controls.editors.ctlTextBox();
            this.ctlGridDataTable_Texts = new bradavel.windows.controls.grids.ctlGridDataTable();
            this.ctlButton_Save = new bradavel.windows.controls.buttons.ctlButton();
            this.ToolStripMenuItem_RenameKey = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_PathFile)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Languages)).BeginInit();
            this.splitContainer_Languages.Panel1.SuspendLayout();
            this.splitContainer_Languages.Panel2.SuspendLayout();
            this.splitContainer_Languages.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlDataGridView_Keys)).BeginInit();
            this.contextMenuStrip_ctlDataGridView_Keys.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_SearchKeys)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Texts)).BeginInit();
            this.SuspendLayout();
            // 
            // ctlTextBox_PathFile
            // 
            this.ctlTextBox_PathFile.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_PathFile.Location = new System.Drawing.Point(6, 14);
            this.ctlTextBox_PathFile.Name = "ctlTextBox_PathFile";
            this.ctlTextBox_PathFile.Size = new System.Drawing.Size(596, 21);
            this.ctlTextBox_PathFile.TabIndex = 0;
            this.ctlTextBox_PathFile.TextChanged += new System.EventHandler(this.ctlTextBox_PathFile_TextChanged);
            // 
            // cltButton_ctlTextBox_PathFile
            // 
            this.cltButton_ctlTextBox_PathFile.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.cltButton_ctlTextBox_PathFile.Location = new System.Drawing.Point(608, 14);
            this.cltButton_ctlTextBox_PathFile.Name = "cltButton_ctlTextBox_PathFile";
            this.cltButton_ctlTextBox_PathFile.Size = new System.Drawing.Size(38, 21);
            this.cltButton_ctlTextBox_PathFile.TabIndex = 1;
            this.cltButton_ctlTextBox_PathFile.Text = "...";
            this.cltButton_ctlTextBox_PathFile.UseVisualStyleBackColor = true;
            this.cltButton_ctlTextBox_PathFile.Click += new System.EventHandler(this.cltButton_ctlTextBox_PathFile_Click);
            // 
            // splitContainer_Languages
            // 
            this.splitContainer_Languages.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainer_Languages.Location = new System.Drawing.Point(3, 40);
            this.splitContainer_Languages.Name = "splitContainer_Languages";
            // 
            // splitContainer_Languages.Panel1
            // 
            this.splitContainer_Languages.Panel1.Controls.Add(this.ctlDataGridView_Keys);
            this.splitContainer_Languages.Panel1.Controls.Add(this.ctlTextBox_SearchKeys);
            // 
            // splitContainer_Languages.Panel2
            // 
            this.splitContainer_Languages.Panel2.Controls.Add(this.ctlGridDataTable_Texts);
            this.splitContainer_Languages.Size = new System.Drawing.Size(716, 347);
            this.splitContainer_Languages.SplitterDistance = 238;
            this.splitContainer_Languages.TabIndex = 5;
            this.splitContainer_Languages.SplitterMoved += new System.Windows.Forms.SplitterEventHandler(this.splitContainer_Languages_SplitterMoved);
            // 
            // ctlDataGridView_Keys
            // 
            this.ctlDataGridView_Keys.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlDataGridView_Keys.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.ctlDataGridView_Keys.ContextMenuStrip = this.contextMenuStrip_ctlDataGridView_Keys;
            this.ctlDataGridView_Keys.Location = new System.Drawing.Point(3, 29);
            this.ctlDataGridView_Keys.Name = "ctlDataGridView_Keys";
            this.ctlDataGridView_Keys.Size = new System.Drawing.Size(232, 315);
            this.ctlDataGridView_Keys.TabIndex = 3;
            this.ctlDataGridView_Keys.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.ctlDataGridView_Keys_CellClick);
            // 
            // contextMenuStrip_ctlDataGridView_Keys
            // 
            this.contextMenuStrip_ctlDataGridView_Keys.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripMenuItem_NewKey,
            this.ToolStripMenuItem_RenameKey,
            this.ToolStripMenuItem_DeleteKey});
            this.contextMenuStrip_ctlDataGridView_Keys.Name = "contextMenuStrip_ctlDataGridView_Keys";
            this.contextMenuStrip_ctlDataGridView_Keys.Size = new System.Drawing.Size(153, 92);
            // 
            // ToolStripMenuItem_NewKey
            // 
            this.ToolStripMenuItem_NewKey.Name = "ToolStripMenuItem_NewKey";
            this.ToolStripMenuItem_NewKey.Size = new System.Drawing.Size(152, 22);
            this.ToolStripMenuItem_NewKey.Text = "New Key";
            this.ToolStripMenuItem_NewKey.Click += new System.EventHandler(this.ToolStripMenuItem_NewKey_Click);
            // 
            // ToolStripMenuItem_DeleteKey
            // 
            this.ToolStripMenuItem_DeleteKey.Name = "ToolStripMenuItem_DeleteKey";
            this.ToolStripMenuItem_DeleteKey.Size = new System.Drawing.Size(152, 22);
            this.ToolStripMenuItem_DeleteKey.Text = "Delete Key";
            this.ToolStripMenuItem_DeleteKey.Click += new System.EventHandler(this.ToolStripMenuItem_DeleteKey_Click);
            // 
            // ctlTextBox_SearchKeys
            // 
            this.ctlTextBox_SearchKeys.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlTextBox_SearchKeys.Location = new System.Drawing.Point(3, 3);
            this.ctlTextBox_SearchKeys.Name = "ctlTextBox_SearchKeys";
            this.ctlTextBox_SearchKeys.Size = new System.Drawing.Size(232, 21);
            this.ctlTextBox_SearchKeys.TabIndex = 2;
            this.ctlTextBox_SearchKeys.TextChanged += new System.EventHandler(this.ctlTextBox_SearchKeys_TextChanged);
            // 
            // ctlGridDataTable_Texts
            // 
            this.ctlGridDataTable_Texts.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.ctlGridDataTable_Texts.DisplayLayout.Appearance = appearance1;
            this.ctlGridDataTable_Texts.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ctlGridDataTable_Texts.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Texts.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_Texts.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ctlGridDataTable_Texts.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.ctlGridDataTable_Texts.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ctlGridDataTable_Texts.DisplayLayout.MaxColScrollRegions = 1;
            this.ctlGridDataTable_Texts.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.CellAppearance = appearance8;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.ForwardDiagonal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            appearance10.TextHAlignAsString = "Left";
            this.ctlGridDataTable_Texts.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.RowAppearance = appearance11;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            this.ctlGridDataTable_Texts.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ctlGridDataTable_Texts.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ctlGridDataTable_Texts.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ctlGridDataTable_Texts.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy;
            this.ctlGridDataTable_Texts.Location = new System.Drawing.Point(3, 3);
            this.ctlGridDataTable_Texts.Name = "ctlGridDataTable_Texts";
            this.ctlGridDataTable_Texts.Size = new System.Drawing.Size(468, 341);
            this.ctlGridDataTable_Texts.TabIndex = 4;
            this.ctlGridDataTable_Texts.Text = "ultraGrid1";
            this.ctlGridDataTable_Texts.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ctlGridDataTable_Texts_InitializeLayout);
            this.ctlGridDataTable_Texts.InitializeRow += new Infragistics.Win.UltraWinGrid.InitializeRowEventHandler(this.ctlGridDataTable_Texts_InitializeRow);
            // 
            // ctlButton_Save
            // 
            this.ctlButton_Save.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ctlButton_Save.Location = new System.Drawing.Point(652, 14);
            this.ctlButton_Save.Name = "ctlButton_Save";
            this.ctlButton_Save.Size = new System.Drawing.Size(67, 21);
            this.ctlButton_Save.TabIndex = 6;
            this.ctlButton_Save.Text = "Save";
            this.ctlButton_Save.UseVisualStyleBackColor = true;
            this.ctlButton_Save.Click += new System.EventHandler(this.ctlButton_Save_Click);
            // 
            // ToolStripMenuItem_RenameKey
            // 
            this.ToolStripMenuItem_RenameKey.Name = "ToolStripMenuItem_RenameKey";
            this.ToolStripMenuItem_RenameKey.Size = new System.Drawing.Size(152, 22);
            this.ToolStripMenuItem_RenameKey.Text = "Rename Key";
            this.ToolStripMenuItem_RenameKey.Click += new System.EventHandler(this.ToolStripMenuItem_RenameKey_Click);
            // 
            // frmStart
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(722, 420);
            this.Controls.Add(this.ctlButton_Save);
            this.Controls.Add(this.splitContainer_Languages);
            this.Controls.Add(this.cltButton_ctlTextBox_PathFile);
            this.Controls.Add(this.ctlTextBox_PathFile);
            this.Name = "frmStart";
            this.Text = "frmStart";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmStart_FormClosing);
            this.Load += new System.EventHandler(this.frmStart_Load);
            this.Shown += new System.EventHandler(this.frmStart_Shown);
            this.Controls.SetChildIndex(this.ctlTextBox_PathFile, 0);
            this.Controls.SetChildIndex(this.cltButton_ctlTextBox_PathFile, 0);
            this.Controls.SetChildIndex(this.splitContainer_Languages, 0);
            this.Controls.SetChildIndex(this.ctlButton_Save, 0);
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_PathFile)).EndInit();
            this.splitContainer_Languages.Panel1.ResumeLayout(false);
            this.splitContainer_Languages.Panel1.PerformLayout();
            this.splitContainer_Languages.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer_Languages)).EndInit();
            this.splitContainer_Languages.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlDataGridView_Keys)).EndInit();
            this.contextMenuStrip_ctlDataGridView_Keys.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ctlTextBox_SearchKeys)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctlGridDataTable_Texts)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// The path box. Changing its text loads the data set from that path and stores the path as
        /// a setting.
        /// </summary>
        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_PathFile;
        /// <summary>
        /// The browse button. Its colors also define the neutral, nothing-to-save look of
        /// ctlButton_Save.
        /// </summary>
        private bradavel.windows.controls.buttons.ctlButton cltButton_ctlTextBox_PathFile;
        /// <summary>
        /// The splitter between the key list and the texts grid. Its position is saved and restored
        /// as a setting.
        /// </summary>
        private System.Windows.Forms.SplitContainer splitContainer_Languages;
        /// <summary>
        /// The list of distinct keys. Its single selected cell drives the texts grid and the key
        /// menu actions.
        /// </summary>
        private bradavel.windows.controls.grids.foundation.ctlDataGridView ctlDataGridView_Keys;
        /// <summary>
        /// The search box, which filters the key list. The menu handlers also set it to jump to a
        /// key.
        /// </summary>
        private bradavel.windows.controls.editors.ctlTextBox ctlTextBox_SearchKeys;
        /// <summary>
        /// The texts grid. It shows one row per culture for the selected key, bound to a copy of
        /// the data.
        /// </summary>
        private bradavel.windows.controls.grids.ctlGridDataTable ctlGridDataTable_Texts;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip_ctlDataGridView_Keys;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_NewKey;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_DeleteKey;
        /// <summary>
        /// The Save button. It is enabled only while private_HasChanges is true, and green while it
        /// is.
        /// </summary>
        private bradavel.windows.controls.buttons.ctlButton ctlButton_Save;
        private System.Windows.Forms.ToolStripMenuItem ToolStripMenuItem_RenameKey;
        #endregion
    }
}  // ---------- namespace ----------
