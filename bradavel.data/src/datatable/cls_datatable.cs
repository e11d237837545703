/*
 * Joins two DataTables in memory by filtering a DataView of one table, for each row of the other,
 * with an expression built from the join parameters. Every result holds the left table's columns
 * prefixed "l." followed by the right table's columns prefixed "r.". The inner, left and right
 * joins each walk one table's rows and copy the other side only when exactly one row matches. The
 * full join runs the left and right joins, merges them and removes duplicate rows.
 */
using System;
using System.Data;

namespace bradavel.data.datatable
{
	/// <summary>
	/// Describes one equality condition between a left and a right column; several parameters are
	/// chained into a single RowFilter.
	/// </summary>
	public class clsJoinParameter
	{
		/// <summary>
		/// Text placed between this condition and the previous one, such as AND or OR; it is
		/// ignored for the first parameter.
		/// </summary>
		public string input_Criteria = "";
		/// <summary>
		/// Only the exact value "string" quotes the compared value, with single quotes doubled; any
		/// other value inserts the raw ToString text into the filter.
		/// </summary>
		public string input_DataType = "";
		/// <summary>
		/// Column names here have square brackets stripped before they are used in the filter or to
		/// read the row.
		/// </summary>
		public string input_LeftKey = "";
		public string input_RightKey = "";

		public clsJoinParameter()
		{

		}

		public clsJoinParameter(string _Criteria, string _DataType, string _LeftKey, string _RightKey)
		{
			input_Criteria = _Criteria;
			input_DataType = _DataType;
			input_LeftKey = _LeftKey;
			input_RightKey = _RightKey;
		}
	}
	public class clsJoin
	{
		public clsJoin()
		{

		}

		/// <summary>
		/// Walks the right table, so result rows follow the right table's order; a right row with
		/// no matching left row, or with several, adds nothing.
		/// </summary>
		public System.Data.DataTable GetInnerJoin(System.Data.DataTable _DataTableLEFT, System.Data.DataTable _DataTableRIGHT, params clsJoinParameter[] _JoinParameters)
		{
			System.Data.DataTable result = new System.Data.DataTable("result");
			System.Data.DataColumn dataColumn;

			foreach (DataColumn dtableLEFT in _DataTableLEFT.Columns)
			{
				dataColumn = dtableLEFT;
				result.Columns.Add("l." + dataColumn.ColumnName.Replace("[", "").Replace("]", ""), dataColumn.DataType);
			}

			foreach (DataColumn dtableRIGHT in _DataTableRIGHT.Columns)
			{
				dataColumn = dtableRIGHT;
				result.Columns.Add("r." + dataColumn.ColumnName.Replace("[", "").Replace("]", ""), dataColumn.DataType);
			}



			DataView dtvLEFT = new DataView(_DataTableLEFT);
			foreach (DataRow dtrRIGHT in _DataTableRIGHT.Rows)
			{
				// The filter must be reset for each row because the empty check below decides
				// whether to prefix the criteria; without the reset, conditions from earlier rows
				// would pile up.
				dtvLEFT.RowFilter = "";
				foreach (clsJoinParameter item in _JoinParameters)
				{
					// Example: parameters ("", "int", ID, CustID) and ("AND", "string", Name,
					// Name) with a right row of CustID 5 and Name a'b give ID = 5 AND Name =
					// 'a''b'.
					if (dtvLEFT.RowFilter == "")
					{
						if (item.input_DataType != "string")
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = " + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString();
						}
						else
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = '" + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString().Replace("'", "''") + "'";
						}

					}
					else
					{
						if (item.input_DataType != "string")
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + " " + item.input_Criteria + " " + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = " + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString();
						}
						else
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + " " + item.input_Criteria + " " + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = '" + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString().Replace("'", "''") + "'";
						}
					}
				}
				if (dtvLEFT.Count == 1)
				{
					System.Data.DataRow dtr = result.NewRow();
					foreach (DataColumn dtableRIGHT in _DataTableRIGHT.Columns)
					{
						dataColumn = dtableRIGHT;
						dtr["r." + dataColumn.ColumnName] = dtrRIGHT[dataColumn.ColumnName];
					}
					foreach (DataColumn dtableLEFT in _DataTableLEFT.Columns)
					{
						dataColumn = dtableLEFT;
						dtr["l." + dataColumn.ColumnName] = dtvLEFT[0][dataColumn.ColumnName];
					}
					result.Rows.Add(dtr);
				}
			}
			return result;
		}

		/// <summary>
		/// Every left row yields exactly one result row, so the result has as many rows as the left
		/// table; right columns stay DBNull unless exactly one right row matches.
		/// </summary>
		public System.Data.DataTable GetLeftJoin(System.Data.DataTable _DataTableLEFT, System.Data.DataTable _DataTableRIGHT, params clsJoinParameter[] _JoinParameters)
		{
			System.Data.DataTable result = new System.Data.DataTable("result");
			System.Data.DataColumn dataColumn;

			foreach (DataColumn dtableLEFT in _DataTableLEFT.Columns)
			{
				dataColumn = dtableLEFT;
				result.Columns.Add("l." + dataColumn.ColumnName.Replace("[", "").Replace("]", ""), dataColumn.DataType);
			}

			foreach (DataColumn dtableRIGHT in _DataTableRIGHT.Columns)
			{
				dataColumn = dtableRIGHT;
				result.Columns.Add("r." + dataColumn.ColumnName.Replace("[", "").Replace("]", ""), dataColumn.DataType);
			}

			DataView dtvRIGHT = new DataView(_DataTableRIGHT);
			foreach (DataRow dtrLEFT in _DataTableLEFT.Rows)
			{
				// The row is created and the left values are copied before matching, so it is
				// added even when no right row matches.
				DataRow dtr = result.NewRow();
				foreach (DataColumn dtableLEFT in _DataTableLEFT.Columns)
				{
					dataColumn = dtableLEFT;
					dtr["l." + dataColumn.ColumnName] = dtrLEFT[dataColumn.ColumnName];
				}

				// Builds the filter as the inner join does, with the roles reversed: right key
				// names go on the filter side and left row values are compared.
				dtvRIGHT.RowFilter = "";
				foreach (clsJoinParameter item in _JoinParameters)
				{
					if (dtvRIGHT.RowFilter == "")
					{
						if (item.input_DataType != "string")
						{
							dtvRIGHT.RowFilter = dtvRIGHT.RowFilter + item.input_RightKey.Replace("[", "").Replace("]", "") + " = " + dtrLEFT[item.input_LeftKey.Replace("[", "").Replace("]", "")].ToString();
						}
						else
						{
							dtvRIGHT.RowFilter = dtvRIGHT.RowFilter + item.input_RightKey.Replace("[", "").Replace("]", "") + " = '" + dtrLEFT[item.input_LeftKey.Replace("[", "").Replace("]", "")].ToString().Replace("'", "''") + "'";
						}

					}
					else
					{
						if (item.input_DataType != "string")
						{
							dtvRIGHT.RowFilter = dtvRIGHT.RowFilter + " " + item.input_Criteria + " " + item.input_RightKey.Replace("[", "").Replace("]", "") + " = " + dtrLEFT[item.input_LeftKey.Replace("[", "").Replace("]", "")].ToString();
						}
						else
						{
							dtvRIGHT.RowFilter = dtvRIGHT.RowFilter + " " + item.input_Criteria + " " + item.input_RightKey.Replace("[", "").Replace("]", "") + " = '" + dtrLEFT[item.input_LeftKey.Replace("[", "").Replace("]", "")].ToString().Replace("'", "''") + "'";
						}
					}
				}
				if (dtvRIGHT.Count == 1)
				{
					foreach (DataColumn dtableRIGHT in _DataTableRIGHT.Columns)
					{
						dataColumn = dtableRIGHT;
						dtr["r." + dataColumn.ColumnName] = dtvRIGHT[0][dataColumn.ColumnName];
					}
				}
				result.Rows.Add(dtr);
			}
			return result;
		}

		/// <summary>
		/// Mirrors GetLeftJoin: one result row per right row, with left columns filled only on a
		/// single left match.
		/// </summary>
		public System.Data.DataTable GetRightJoin(System.Data.DataTable _DataTableLEFT, System.Data.DataTable _DataTableRIGHT, params clsJoinParameter[] _JoinParameters)
		{
			System.Data.DataTable result = new System.Data.DataTable("result");
			System.Data.DataColumn dataColumn;

			foreach (DataColumn dtableLEFT in _DataTableLEFT.Columns)
			{
				dataColumn = dtableLEFT;
				result.Columns.Add("l." + dataColumn.ColumnName.Replace("[", "").Replace("]", ""), dataColumn.DataType);
			}

			foreach (DataColumn dtableRIGHT in _DataTableRIGHT.Columns)
			{
				dataColumn = dtableRIGHT;
				result.Columns.Add("r." + dataColumn.ColumnName.Replace("[", "").Replace("]", ""), dataColumn.DataType);
			}

			DataView dtvLEFT = new DataView(_DataTableLEFT);
			foreach (DataRow dtrRIGHT in _DataTableRIGHT.Rows)
			{
				DataRow dtr = result.NewRow();
				foreach (DataColumn dtableRIGHT in _DataTableRIGHT.Columns)
				{
					dataColumn = dtableRIGHT;
					dtr["r." + dataColumn.ColumnName] = dtrRIGHT[dataColumn.ColumnName];
				}

				dtvLEFT.RowFilter = "";
				foreach (clsJoinParameter item in _JoinParameters)
				{
					if (dtvLEFT.RowFilter == "")
					{
						if (item.input_DataType != "string")
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = " + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString();
						}
						else
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = '" + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString().Replace("'", "''") + "'";
						}
					}
					else
					{
						if (item.input_DataType != "string")
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + " " + item.input_Criteria + " " + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = " + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString();
						}
						else
						{
							dtvLEFT.RowFilter = dtvLEFT.RowFilter + " " + item.input_Criteria + " " + item.input_LeftKey.Replace("[", "").Replace("]", "") + " = '" + dtrRIGHT[item.input_RightKey.Replace("[", "").Replace("]", "")].ToString().Replace("'", "''") + "'";
						}
					}
				}
				if (dtvLEFT.Count == 1)
				{
					foreach (DataColumn dtableLEFT in _DataTableLEFT.Columns)
					{
						dataColumn = dtableLEFT;
						dtr["l." + dataColumn.ColumnName] = dtvLEFT[0][dataColumn.ColumnName];
					}
				}
				result.Rows.Add(dtr);
			}
			return result;
		}

		/// <summary>
		/// Example: left keys A,B and right keys B,C give left join rows A-null and B-B and right
		/// join rows B-B and null-C; merging makes four rows, and the distinct pass keeps three.
		/// </summary>
		public System.Data.DataTable GetFullJoin(System.Data.DataTable _DataTableLEFT, System.Data.DataTable _DataTableRIGHT, params clsJoinParameter[] _JoinParameters)
		{
			System.Data.DataTable result = new System.Data.DataTable("result");

			// Both joins build identical column lists, so Merge appends the right join's rows
			// without adding columns.
			result = GetLeftJoin(_DataTableLEFT, _DataTableRIGHT, _JoinParameters);
			result.Merge(GetRightJoin(_DataTableLEFT, _DataTableRIGHT, _JoinParameters));

			// Each column name is placed at its ordinal, so ToTable keeps the original column
			// order while comparing all columns to find duplicates.
			string[] fields = new string[result.Columns.Count];
			foreach (DataColumn field in result.Columns)
				fields.SetValue(field.ColumnName, field.Ordinal);

			DataView view = new DataView(result);
			return view.ToTable(true, fields);
		}
	}
}
