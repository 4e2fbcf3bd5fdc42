using System;
using System.Windows.Forms;

namespace GarroNex.PlugIn.QBOI
{
    /// <summary>
    /// Lists the GarroNex objects linked to one QuickBooks record (DTRows: ID, Name, IsLinked) under
    /// the ToLabel caption; clearing a row's IsLinked and choosing OK tells the caller to unlink it.
    /// </summary>
    public class QBMapDetails : LinkAyaObjectToQBConfirm
    {
        public QBMapDetails()
        {
            this.Text = "QuickBooks map details";
            this.Name = "QBMapDetails";
        }
    }
}
