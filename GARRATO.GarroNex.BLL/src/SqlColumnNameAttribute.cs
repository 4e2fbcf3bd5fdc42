/*
 * Attribute that ties a property to a SQL column name and, optionally, a second value column name.
 * The one-argument form sets the value column to an empty string.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
  [AttributeUsage(AttributeTargets.Property)]
    public class SqlColumnNameAttribute : Attribute
    {
    private string _SqlColumnName;
    private string _SqlValueColumnName;
    public SqlColumnNameAttribute (string sqlColumnName)
    {
        _SqlColumnName = sqlColumnName;
        _SqlValueColumnName = "";
          }
    public SqlColumnNameAttribute (string sqlColumnName, string sqlValueColumnName)
    {
        _SqlColumnName = sqlColumnName;
        _SqlValueColumnName = sqlValueColumnName;
          }
    public string SqlColumnName
    {
          get
            {
            return _SqlColumnName;           
            }        
      }
    public string SqlValueColumnName
    {
          get
            {
            return _SqlValueColumnName;           
            }        
      }
    }
 
}
