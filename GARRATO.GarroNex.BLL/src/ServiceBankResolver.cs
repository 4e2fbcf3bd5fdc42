/*
 * Finds which object holds the service bank for a given client ID. It is the client itself if the
 * client uses banking, otherwise the client's head office if that uses banking, otherwise nothing.
 * BankableObject runs a DataPortal fetch and returns the resolved TypeAndID.
 */
using System;
using CSLA;
using CSLA.Data;
using System.Data;
using System.ComponentModel;


namespace GARRATO.GarroNex.BLL
{
//Serves to return the type+ID of the owner when the client BankableObject is the client and client resolves it to the owner
 [Serializable()]
 [EditorBrowsable(EditorBrowsableState.Never)]
 internal class  ServiceBankResolver : ReadOnlyBase
 { 
  #region Constructor
  private ServiceBankResolver()
  {
  // Stays null when the client row is missing or neither client nor head office uses banking, so
  // BankableObject then returns null.
  mBankableObject = null;
}

  #endregion
  #region Fields 
  private TypeAndID mBankableObject;
  #endregion
  #region Factory Methods
  internal static TypeAndID BankableObject(Guid ID)
      { 
     return ((ServiceBankResolver)DataPortal.Fetch(new Criteria(ID))).mBankableObject; 
      } 
      
  #endregion
  #region DataPortal
     [Serializable()]
     private class Criteria
     {
      public Guid ID;

      public
      Criteria(Guid _ID)
      {
         ID = _ID;
       }
     }
    protected override void DataPortal_Fetch(object Criteria)
    {
      Criteria crit = (Criteria)Criteria;
      
      SafeDataReader dr = null;
      try
      {
        // The left outer join still returns the client row when it has no head office; the head
        // office columns are then null.
        dr = DBUtil.GetReaderFromSQLString(" SELECT ACLIENT.AUSESBANKING  AS CLIENTUSESBANKING, AHEADOFFICE.AUSESBANKING AS HEADOFFICEUSESBANKING, AHEADOFFICE.AID AS HEADOFFICEID FROM ACLIENT LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  WHERE ACLIENT.AID= @ID", crit.ID);

        if (dr.Read())
        {
          // The client's own flag is checked first, so a client that banks wins over its head
          // office.
          if(dr.GetBoolean("CLIENTUSESBANKING"))
          {
            //use client
            mBankableObject = new TypeAndID(RootObjectTypes.Client, crit.ID); 
          }
          else if (dr.GetBoolean("HEADOFFICEUSESBANKING"))
          {
            //use ho
            mBankableObject = new TypeAndID(RootObjectTypes.HeadOffice, dr.GetGuid("HEADOFFICEID"));
          }
        }
      }
      finally
      {
        if (dr != null)
          dr.Close();
      }
    }
    #endregion DataPortal
  }//Class
}//Namespace
