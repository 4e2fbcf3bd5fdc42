/*
 * Copies any report source into a ReportDataSet. Data sets and data tables are merged as they are,
 * while an object or a list of objects is flattened by reflection into tables. Fill picks the case
 * and hands object sources to FillTable. FillTable builds a table's columns once from the
 * descriptors ItemProperties finds, maps each property type through ColumnType, and recurses for
 * every list-valued property. Child tables are tied to their parent by a relation from the
 * parent's RowNumber to the child's ParentRowNumber, so rows must be numbered in the order they
 * are added.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Fills a ReportDataSet from any report data source: a data set, a data table
    /// or a list of business objects (one column per public property, one row per item;
    /// a property holding a list becomes a child table related by row number)
    /// </summary>
    public class ReportDataSetAdapter
    {
        public void Fill(ReportDataSet ds, object source)
        {
            // A null source adds nothing to the data set.
            if (source == null)
                return;
            if (source is DataSet)
            {
                ds.Merge((DataSet)source);
                return;
            }
            if (source is DataTable)
            {
                ds.Merge((DataTable)source);
                return;
            }
            IEnumerable list = source as IEnumerable;
            // A string is enumerable but is one value, so it and any non-list object are wrapped
            // as a one-item list. The table is named after the source's runtime type, e.g. a
            // single Customer object fills a table named Customer.
            if (list == null || source is string)
                list = new object[] { source };
            FillTable(ds, source.GetType().Name, list, ItemProperties(source), null, -1);
        }

        private static PropertyDescriptorCollection ItemProperties(object list)
        {
            // Column descriptors come, in order, from an ITypedList, else from the first non-null
            // item's runtime type, else from the type of an int indexer named Item. Failing all
            // three, an empty set is returned, which gives a table with only its row number
            // columns.
            if (list is ITypedList)
                return ((ITypedList)list).GetItemProperties(null);
            foreach (object o in (list as IEnumerable) ?? new object[] { list })
                if (o != null)
                    return TypeDescriptor.GetProperties(o);
            //an empty list still gives its columns through its typed indexer
            System.Reflection.PropertyInfo indexer = list.GetType().GetProperty("Item", new Type[] { typeof(int) });
            if (indexer != null)
                return TypeDescriptor.GetProperties(indexer.PropertyType);
            return new PropertyDescriptorCollection(null);
        }

        private static Type ColumnType(Type t)
        {
            // Nullable wrappers are unwrapped first, so int? becomes an int column. Enums are
            // stored as their names in a string column, object stays object, and any other type (a
            // nested class, say) becomes a string column filled with its ToString text.
            Type u = Nullable.GetUnderlyingType(t);
            if (u != null) t = u;
            if (t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime) || t == typeof(Guid))
                return t.IsEnum ? typeof(string) : t;
            if (t == typeof(object))
                return typeof(object);
            return typeof(string);
        }

        private static void FillTable(DataSet ds, string tableName, IEnumerable list, PropertyDescriptorCollection props, string parentTable, int parentRow)
        {
            // A table already in the set is reused as it is, so its columns are only built on the
            // first call for that name and later rows must fit them.
            DataTable table = ds.Tables[tableName];
            bool isNew = table == null;
            if (isNew)
            {
                table = new DataTable(tableName);
                if (parentTable != null)
                    table.Columns.Add("ParentRowNumber", typeof(int));
                table.Columns.Add("RowNumber", typeof(int));
                foreach (PropertyDescriptor p in props)
                {
                    // List-valued properties get a child table instead of a column. A property
                    // name already present is skipped, so it cannot collide with RowNumber,
                    // ParentRowNumber or an earlier property.
                    if (IsList(p.PropertyType) || table.Columns.Contains(p.Name))
                        continue;
                    table.Columns.Add(p.Name, ColumnType(p.PropertyType));
                }
                ds.Tables.Add(table);
                // The relation is added without constraints, so no unique key is forced on the
                // parent's RowNumber column.
                if (parentTable != null)
                    ds.Relations.Add(parentTable + "_" + tableName, ds.Tables[parentTable].Columns["RowNumber"], table.Columns["ParentRowNumber"], false);
            }

            foreach (object item in list)
            {
                if (item == null)
                    continue;
                DataRow row = table.NewRow();
                // RowNumber is the count of rows already in the table, so numbering is zero-based
                // and continues across calls for the same table name. A null item is skipped
                // without using a number.
                int rowNumber = table.Rows.Count;
                row["RowNumber"] = rowNumber;
                if (parentTable != null)
                    row["ParentRowNumber"] = parentRow;
                foreach (PropertyDescriptor p in props)
                {
                    object v = p.GetValue(item);
                    if (IsList(p.PropertyType))
                    {
                        // The child table is named after the parent table, an underscore and the
                        // property, e.g. Order_Lines, and each of its rows records this row's
                        // number as ParentRowNumber.
                        if (v != null)
                            FillTable(ds, tableName + "_" + p.Name, (IEnumerable)v, ItemProperties(v), tableName, rowNumber);
                        continue;
                    }
                    DataColumn col = table.Columns[p.Name];
                    // A string value landing in a column that is neither string nor object is
                    // stored as DBNull instead of being parsed. String columns get ToString text,
                    // and other columns take the value unchanged.
                    if (v == null || v is DBNull || (v is string && col.DataType != typeof(string) && col.DataType != typeof(object)))
                        row[col] = DBNull.Value;
                    else if (col.DataType == typeof(string))
                        row[col] = v.ToString();
                    else
                        row[col] = v;
                }
                table.Rows.Add(row);
            }
        }

        private static bool IsList(Type t)
        {
            // Strings are excluded because they are enumerable but must stay a single column.
            return t != typeof(string) && typeof(IEnumerable).IsAssignableFrom(t);
        }
    }
}
