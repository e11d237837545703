/*
 * Runs a list of action rows, each of which may start a program (marked {execute}) and may also
 * run a SQL statement (marked {sql}). The two checks are independent, so a row with both starts
 * the program first and then runs the query. For each kind, StripSegment first cuts away the other
 * kind's part of the row. The rest is then split on {arguments} or {sqlserver} into two trimmed
 * pieces.
 */
using System;
using System.Diagnostics;
using System.Linq;

using bradavel.data;
using bradavel.data.enums;

namespace bradavel.misc.actions
{
    public class clsActions
    {
        public void DoActions(string[] _Actions)
        {
            foreach (string Row in _Actions)
            {
                if (Row.Contains("{execute}"))
                {
                    if (Row.Contains("{arguments}"))
                    {
                        string File = "";
                        string Options = "";

                        int i = 0;
                        // Example: for "{execute}app.exe{arguments}-x{sql}q{sqlserver}c" the {sql}
                        // part is cut off and the marker removed, leaving "app.exe{arguments}-x",
                        // so File is "app.exe" and Options is "-x"; any pieces after the second
                        // are ignored.
                        foreach (string s in StripSegment(Row, "{sql}", "{execute}").Replace("{execute}", "").Split(
                            new string[] { "{arguments}" }, StringSplitOptions.None))
                        {
                            if (i == 0) { File = s.Trim(); }
                            if (i == 1) { Options = s.Trim(); }

                            i += 1;
                        }

                        Process p = new Process();

                        p.StartInfo.FileName = File;
                        p.StartInfo.Arguments = Options;

                        // The process is started but not waited on, so the loop moves on at once.
                        p.Start();
                    }
                    else
                    {
                        Process.Start(
                            StripSegment(Row, "{sql}", "{execute}").Replace("{execute}", ""));
                    }
                }
                
                if (Row.Contains("{sql}"))
                {
                    string Query = "";
                    string Connection = "";

                    int i = 0;
                    // For the same example row the text before {sql} is removed, giving Query "q"
                    // and Connection "c"; without {sqlserver}, Connection stays empty.
                    foreach (string s in StripSegment(Row, "{execute}", "{sql}").Replace("{sql}", "").Split(
                        new string[] { "{sqlserver}" }, StringSplitOptions.None))
                    {
                        if (i == 0) { Query = s.Trim(); }
                        if (i == 1) { Connection = s.Trim(); }

                        i += 1;
                    }

                    clsData c = new clsData(default(clsEnums.ConnectionTypes), Connection);

                    // Doubled single quotes are collapsed before running, so "it''s" becomes
                    // "it's".
                    c.ExecuteQuery(Query.Replace("''", "'"));
                    c.ConnectionClose();
                }
            }
        }

        /// <summary>
        /// Removes the part of the row that starts at the given marker and runs to the
        /// other marker, or to the end of the row if the other marker does not follow it.
        /// </summary>
        private static string StripSegment(string row, string marker, string other)
        {
            int start = row.IndexOf(marker);
            if (start < 0) { return row; }
            int end = row.IndexOf(other, start + marker.Length);
            // Example: for "A{sql}B{execute}C" with marker {sql} the result is "A{execute}C"; if
            // no {execute} follows the {sql}, the result is just "A".
            return end < 0 ? row.Substring(0, start) : row.Remove(start, end - start);
        }
    }
}
