/*
 * Carries one search hit: its rank, a description and extract text, the ancestor root object type
 * and ID, and creation and modification audit values. Every property simply reads or writes its
 * backing field.
 */
using System;
using CSLA;
using System.ComponentModel;
using GARRATO.Data;


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// SearchResult business object (table aSearch.)
	///</summary>
	[Serializable()]
	public struct SearchResult
	{
		#region  Business Properties and Methods 
		/// <summary>
		/// As a struct it is copied on assignment, so setting a property on a copy leaves the
		/// original value unchanged.
		/// </summary>
		private float rank;public float Rank{
			set{rank=value;}
			get{return rank;}
		}

		private string description;public string Description{
			set{description=value;}
			get{return description;}
		}

		private RootObjectTypes ancestorRootObjectType;public RootObjectTypes AncestorRootObjectType{
			set{ancestorRootObjectType=value;}
			get{return ancestorRootObjectType;}
		}

		private Guid ancestorRootObjectID;public Guid AncestorRootObjectID{
			set{ancestorRootObjectID=value;}
			get{return ancestorRootObjectID;}
		}

		private string extract;public string Extract{
			set{extract=value;}
			get{return extract;}
		}
		private CSLA.SmartDate mCreated;
		public CSLA.SmartDate Created{set{mCreated=value;}get{return mCreated;}}
		private CSLA.SmartDate mModified;
		public CSLA.SmartDate Modified{set{mModified=value;}get{return mModified;}}
		private Guid mCreator;
		public Guid Creator{set{mCreator=value;}get{return mCreator;}}
		private Guid mModifier;
		public Guid Modifier{set{mModifier=value;}get{return mModifier;}}

		#endregion
	}
}
