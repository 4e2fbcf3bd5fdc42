using System.Drawing.Imaging;
using System.Data.SqlClient;
using System.Xml.Serialization;

using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// 维护类型
    /// </summary>
    public enum WorkorderPreventiveMaintenanceTypes
    {
        /// <summary>
        /// 型号
        /// </summary>
        Model = 1,
        /// <summary>
        /// 产品
        /// </summary>
        Unit = 2,
        /// <summary>
        /// 客户
        /// </summary>
        Client = 3,
    }
}
