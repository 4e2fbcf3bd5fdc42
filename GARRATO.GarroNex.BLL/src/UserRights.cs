/*
 * Holds the UserRight children of one security group, loaded from a reader and saved within the
 * parent's transaction. New items come through Add, which applies the create-right check in
 * UserRight.NewItem. Update first writes the items held in deletedList and clears it, then writes
 * the remaining items.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;
using System.Security.Principal;
using System.Security.Cryptography;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class UserRights : BusinessCollectionBase
	{
		private UserRights()
		{
			MarkAsChild();

			AllowSort = false;
			AllowFind = true;
			AllowEdit = true;
			AllowNew = false;
			AllowRemove = false;
		}


		#region Properties
		public UserRight this[int Item]
		{
			get { return (UserRight)List[Item]; }
		}

		/// <summary>
		/// Matches the right name exactly and case-sensitively, and returns the first hit or null.
		/// </summary>
		public UserRight this[string UserRightName]
		{
			get
			{
				foreach (UserRight a in this.List)
				{
					if (a.Right == UserRightName)
					{
						return a;
					}
				}
				return null;
			}
		}

		#endregion
		#region Methods


		public void Remove(UserRight obj)
		{
			List.Remove(obj);
		}

		public void Remove(string UserRightID)
		{
			// Text that is not a Guid throws FormatException. The loop stops at the first match,
			// because changing the list during enumeration would break the enumerator.
			Guid idToDelete = new Guid(UserRightID);
			foreach (UserRight d in this.List)
			{
				if (d.ID == idToDelete)
				{
					List.Remove(d);
					break;
				}
			}
		}

		public void Remove(Guid UserRightID)
		{
			foreach (UserRight d in this.List)
			{
				if (d.ID == UserRightID)
				{
					List.Remove(d);
					break;
				}
			}
		}

		public UserRight Add(SecurityGroup obj)
		{
			UserRight item = UserRight.NewItem(obj);
			List.Add(item);
			return item;
		}

		/// <summary>
		/// The new item is writable, so setting Right and SecurityLevel goes through the setters
		/// and marks it dirty.
		/// </summary>
		public UserRight Add(SecurityGroup obj, string sRight, SecurityLevelTypes slt)
		{
			UserRight item = UserRight.NewItem(obj);
			item.Right = sRight;
			item.SecurityLevel = slt;
			List.Add(item);
			return item;
		}


		public bool Contains(UserRight obj)
		{
			foreach (UserRight i in this)
			{
				if (i.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}

		public bool Contains(string UserRight)
		{
			foreach (UserRight i in this)
			{
				if (i.Right == UserRight)
				{
					return true;
				}
			}
			return false;
		}

		public bool ContainsDeleted(UserRight obj)
		{
			foreach (UserRight i in this.deletedList)
			{
				if (i.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}

		public bool ContainsDeleted(string UserRightID)
		{
			Guid idToFind = new Guid(UserRightID);
			foreach (UserRight d in this.deletedList)
			{
				if (d.ID == idToFind)
				{
					return true;
				}
			}
			return false;
		}
		#endregion

        #region Factory Methods

		internal static UserRights NewItems()
		{
			return new UserRights();
		}

		internal static UserRights GetItems(SafeDataReader dr)
		{
			UserRights obj = new UserRights();
			obj.Fetch(dr);
			return obj;
		}

		#endregion

		#region Data Access
		/// <summary>
		/// Reads every remaining row. If one row fails the load-right check in UserRight.GetItem,
		/// it throws and aborts the whole fetch.
		/// </summary>
		private void Fetch(SafeDataReader dr)
		{
			while (dr.Read())
			{
				List.Add(UserRight.GetItem(dr));
			}
		}

		internal void Update(SecurityGroup obj,IDbTransaction tr)
		{
			foreach (UserRight i in this.deletedList)
			{
				i.Update(obj,tr);
			}
			// Cleared after writing so the same deletes are not sent again on a later save.
			deletedList.Clear();

			foreach (UserRight i in this)
			{
				i.Update(obj,tr);
			}

		}
		#endregion
	}
}
