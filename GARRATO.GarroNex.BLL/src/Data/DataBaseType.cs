// GARRATO.Data: the program's own database layer (missing from the shipped files), written from its callers in the BLL.
namespace GARRATO.Data
{
    /// <summary>
    /// The database servers the business layer speaks to. Callers name them as in config.txt
    /// (GARRATO.Profile.GarroNexConnectionSettings.DataBaseType).
    /// </summary>
    public enum DataBaseType
    {
        UnknownDBType,
        FireBird,
        MSSQL
    }
}
