/*
 * Looks up the upgrade information address for a given product name and version in an XML update
 * list that is downloaded on every call; nothing is cached.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.IO;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// 
    /// </summary>
    [Serializable()]
    public class CheckForUpdate
    {
        /// <summary>
        /// 
        /// </summary>
        /// <param name="sProductName"></param>
        /// <param name="sVersion"></param>
        /// <returns></returns>
        public static string UpdateUrl(string sProductName, string sVersion)
        {
            // Only WebException is caught, and its message is returned as the result, so a caller
            // can get an address, an empty string for no match, or error text; other failures,
            // such as malformed XML, propagate.
            try
            {
                System.Net.WebClient wClient = new System.Net.WebClient();

                Stream s = wClient.OpenRead("https://www.product-updates.example/updates/updates.xml");

                DataSet ds = new DataSet();

                // ReadXml turns the repeated XML elements into rows of the DataSet's first table,
                // which must have Product, Version and UpgradeInfoUrl columns or the indexers
                // below throw.
                ds.ReadXml(s);

                s.Close();

                foreach (DataRow dr in ds.Tables[0].Rows)
                {
                    
                    // Both values must match exactly, including case, and the first matching row
                    // wins.
                    if (dr["Product"].ToString() == sProductName && dr["Version"].ToString() == sVersion)
                    {
                       return dr["UpgradeInfoUrl"].ToString();
                    }
                }

                //wasn'there
                 return "";
                
                
            }catch(System.Net.WebException e)
            {
                //some kind of problem trapped (probably no connection or file not found) so return it...
               return e.Message;
            }
            
        }
    }
}
