/*
 * Loads one video row by ID and exposes its columns as read-only properties. The constructor
 * stores the data object and the ID, then calls Initialize, which runs SELECT * on the videos
 * table for that ID and builds a settings-table reader. Every property reads from the first row of
 * the loaded table. The two Complete properties prefix the stored paths with the "website"
 * setting, and calling Initialize again reloads both the row and the reader.
 */
using System;
using System.Data;

using bradavel.network;
using bradavel.misc;
using bradavel.foundation;

namespace briraRo.data.video
{
    public class clsVideo
    {
        #region Module Variables ...

        private bradavel.data.clsData
            private_clsData;

        private bradavel.data.settingstable.clsSettingsTable
            private_clsSettingsTable;

        /// <summary>
        /// Holds the result of Initialize's query. The properties index Rows[0], so they need at
        /// least one row; an ID with no matching row makes every property throw there.
        /// </summary>
        private System.Data.DataTable
            private_DataTable_Video;

        private int private_VideoID = 0;
        #endregion

        #region Constructor / Destructor / Init ...

        public clsVideo(bradavel.data.clsData _clsData, int _VideoID)
        {
            private_clsData = _clsData;
            // The ID must be stored before Initialize runs, because the WHERE clause is built from
            // it.
            private_VideoID = _VideoID;

            Initialize();
        }

        #endregion

        #region Properties ...

        // ID ...
        public int ID
        {
            get
            {
                // ID is read back from the loaded row rather than from private_VideoID, going
                // through its string form into Convert.ToInt32.
                return 
                    Convert.ToInt32(
                        private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_ID.Replace("[", "").Replace("]", "")].ToString()
                    );
            }
        }

        // FK_Exam ...
        public int FK_Exam
        {
            get
            {
                // An unset foreign key, NULL in the row, reads as 0, as on FK_Question, FK_Answer
                // and FK_Help.
                return private_DataTable_Video.Rows[0].IsNull(_Variables.static_attribute_Videos_FK_Exam.Replace("[", "").Replace("]", "")) ? 0 :
                    Convert.ToInt32(
                        private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_FK_Exam.Replace("[", "").Replace("]", "")].ToString()
                    );
            }
        }


        // FK_Question ...
        public int FK_Question
        {
            get
            {
                return private_DataTable_Video.Rows[0].IsNull(_Variables.static_attribute_Videos_FK_Question.Replace("[", "").Replace("]", "")) ? 0 :
                    Convert.ToInt32(
                        private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_FK_Question.Replace("[", "").Replace("]", "")].ToString()
                    );
            }
        }


        // FK_Answer ...
        public int FK_Answer
        {
            get
            {
                return private_DataTable_Video.Rows[0].IsNull(_Variables.static_attribute_Videos_FK_Answer.Replace("[", "").Replace("]", "")) ? 0 :
                    Convert.ToInt32(
                        private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_FK_Answer.Replace("[", "").Replace("]", "")].ToString()
                    );
            }
        }


        // FK_Help ...
        public int FK_Help
        {
            get
            {
                return private_DataTable_Video.Rows[0].IsNull(_Variables.static_attribute_Videos_FK_Help.Replace("[", "").Replace("]", "")) ? 0 :
                    Convert.ToInt32(
                        private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_FK_Help.Replace("[", "").Replace("]", "")].ToString()
                    );
            }
        }

        // VideoURL ...
        public string VideoURL
        {
            get
            {
                // A NULL URL column comes back as an empty string, since DBNull.ToString returns
                // one.
                return
                    private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_VideoURL.Replace("[", "").Replace("]", "")].ToString();
            }
        }


        // VideoThumbnailURL ...
        public string VideoThumbnailURL
        {
            get
            {
                return
                    private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_VideoThumbnailURL.Replace("[", "").Replace("]", "")].ToString();
            }
        }


        // VideoURLComplete ...
        public string VideoURLComplete
        {
            get
            {
                // The setting and the stored path are joined with no separator added. A setting
                // "site/" and a path "v/1.mp4" give "site/v/1.mp4", so any slash must already be
                // in one of them.
                return
                    this.private_clsSettingsTable.GetSetting("website") + private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_VideoURL.Replace("[", "").Replace("]", "")].ToString();
            }
        }

        // VideoThumbnailURLComplete ...
        public string VideoThumbnailURLComplete
        {
            get
            {
                return
                    this.private_clsSettingsTable.GetSetting("website") + private_DataTable_Video.Rows[0][_Variables.static_attribute_Videos_VideoThumbnailURL.Replace("[", "").Replace("]", "")].ToString();
            }
        }

        #endregion

        #region Functions / Procedures ...

        // Initialize ...
        public void Initialize()
        {
            string SQL
                = "";

            SQL
                = " SELECT * " + Environment.NewLine;

            // Brackets are removed from each configured name and then re-added, so names stored
            // with or without brackets give the same three-part table name.
            SQL
                = SQL
                    + "FROM [" + _Variables.static_Database.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_schema_exam.Replace("[", "").Replace("]", "") + "].[" + _Variables.static_table_Videos.Replace("[", "").Replace("]", "") + "] " + Environment.NewLine;

            SQL
                = SQL
                    + "WHERE [ID] = " + private_VideoID.ToString();

            // Replaces any previously loaded table, so a later Initialize call picks up changes to
            // the row.
            private_DataTable_Video
                =
                    private_clsData
                        .GetDataTable(
                            SQL
                            , _Variables.static_table_Videos.Replace("[", "").Replace("]", ""), _Variables.static_schema_exam.Replace("[", "").Replace("]", "")
                        );

            // The settings reader is created here, not in the constructor, so it exists only once
            // Initialize has run. VideoURLComplete and VideoThumbnailURLComplete read the
            // "website" setting through it.
            private_clsSettingsTable
                =
                    new bradavel.data.settingstable.clsSettingsTable(
                            private_clsData
                            , _Variables.static_Database      // CatalogDB
                            , _Variables.static_schema_sys      // CatalogDB_SchemaSys
                            , _Variables.static_table_Settings    // SettingsTable
                            , true                                // LogWrite
                        );
        }
        #endregion
    }
}
