using System;
using System.Security.Principal;
using System.Security;
using System.IO;
using System.Xml.Serialization;

using CSLA;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Maintenance (read only object).<br/>
    /// 读维护
    /// This is a generated <see cref="Maintenance"/> business object.
    /// 这是一个生成的维护业务对象.
    /// </summary>
    /// <remarks>
    /// This class is an object meant for data basic operation. 
    /// 此类是基本操作数据的对象。
    /// Performance operation are as   
    /// 性能操作
    /// 	-Eraser Datebase
    /// 			

    /// 	-Backup Datebase
    /// That is a readonly class.
    /// </remarks>
    [Serializable()]
    public class Maintenance : ReadOnlyBase
    {
        #region Business Properties and Methods

        private bool bResult;	
        private Guid mID = Guid.NewGuid(); 
        /// <value>
        ///  Get  Current Operation result. if true is ok;else is error.
        /// 获取当前操作的结果，如果为真，表示成功；否则表示失败
        /// </value>
        public bool Result
        {
            get { return bResult; }		
        }

        /// <value>
        ///  Get  The New Maintenance Object's ID.
        /// 获取新的维护对象的 ID
        /// </value>
        public Guid ID
        {
            get { return mID; }
        }

        private Maintenance()
        { }		/* Require use of factory methods */

        ///<value>
        /// Return current maintenance description

        /// 返回当前的更新描述
        ///</value>
        ///<returns>
        /// Return a maintenance description.
        /// 返回一个维护描述
        ///</returns>
        ///
        public override string ToString()
        {
            return "Eraser DataBase" + mID.ToString();
        }

        /// <summary>
        /// Compares the value of the current instance with
        /// another object of the same type.
        /// 与一个相同类型对象的当前实例的比较。
        /// </summary>
        /// <value>
        /// A value indicating the result of the comparison.
        /// 一个价值表示的比较结果。
        /// </value>
        /// <returns>
        /// <b>true</b> if the obj parameter is the same type
        /// as the current instance and has the same value;
        /// <b>false</b> otherwise.
        /// </returns>
        /// <param name="obj">
        /// An object to compare with this instance.
        /// 对象比较此实例
        /// </param>
        public override bool Equals(Object obj)
        {
            if (obj == null || GetType() != obj.GetType())
                return false;

            Maintenance in2 = (Maintenance)obj;
            if (mID == in2.mID)
                return true;
            return false;
        }


        /// <summary>
        /// Get a hashcode of the instance.
        /// 获取此实例的一个哈希码。
        /// </summary>
        /// <returns>
        /// The hashcode of the instance.
        /// 哈希码的实例。
        /// </returns>
        public override int GetHashCode()
        {
            return ToString().GetHashCode();
        }


        #endregion

        #region Factory Methods

        /// <summary>
        /// Eraser DataBase.
        /// 擦除数据库。
        /// </summary>
        /// <returns>
        /// A reference to the created <see cref="Maintenance"/> object.
        /// 指向创建的<see cref="维护"/>对象的引用。
        /// </returns>
        public static Maintenance EraseDatabase()
        {

            int iRight = AyaBizUtils.Right(RootObjectTypes.Maintenance);
            if (iRight > 1)
            {
                return (Maintenance)DataPortal.Fetch(new Criteria(("EraserDatabase"), ""));
            }
            else
            {
                throw new SecurityException(string.Format(LocalizedTextTable.GetEnumDescription(BLLErrorIndex.NO_RIGHT), LocalizedTextTable.GetEnumDescription(RootObjectTypes.Maintenance)));
            }
        }

        /// <summary>
        /// Backup DataBase.
        /// 备份数据库。
        /// </summary>
        /// <param name="sPath">
        /// The backup path.
        /// 备份路径
        /// </param>
        /// <returns>
        /// A reference to the created <see cref="Maintenance"/> object.
        /// 指向创建的<see cref="维护"/>对象的引用。
        /// </returns>
        public static Maintenance BackupDatabase(String sPath)
        {
            int iRight = AyaBizUtils.Right(RootObjectTypes.Maintenance);
            if (iRight > 1)
            {
                return (Maintenance)DataPortal.Fetch(new Criteria(("BackupDatabase"), sPath));
            }
            else
            {
                throw new SecurityException(string.Format(LocalizedTextTable.GetEnumDescription(BLLErrorIndex.NO_RIGHT), LocalizedTextTable.GetEnumDescription(RootObjectTypes.Maintenance)));
            }
        }
        #endregion
        #region Data Access Portal

        [Serializable()]
        private class Criteria
        {
            public String Command;
            public String Path;
            public Criteria(String _Command, String _Path)
            {
                Command = _Command;
                Path = _Path;
            }
        }       


        /// <summary>
        /// Loads a <see cref="Maintenance"/> object from the database, based on given criteria.
        /// 加载基于给定的条件<see cref="维护"/>对象从数据库中。
        /// </summary>
        /// <param name="Criteria">The criteria.</param>
        protected override void DataPortal_Fetch(Object Criteria)

        {
        }

        #endregion
    }
}
