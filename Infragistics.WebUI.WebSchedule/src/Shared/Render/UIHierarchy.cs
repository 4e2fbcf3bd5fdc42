using System;
using System.Collections;
using System.Web.UI;
using Infragistics.WebUI.WebSchedule;

namespace Infragistics.WebUI.Shared.Render
{
	/// <summary>
	/// The definition of the UIHierarchyNode class.
	/// </summary>
	public class UIHierarchyNode : IUIHierarchyNode
	{	
		private UIHierarchyNode( UIElement uie )	{ thisNode = uie; }

		private class Factory : IUIHierarchyBuilder
		{
			internal Factory() {}

			public IUIHierarchyNode CreateUIHierarchyNode( UIElement uie )
			{
				IUIHierarchyNode hierarchyNode;

				hierarchyNode = new UIHierarchyNode( uie );
				uie.Container = hierarchyNode;

				return hierarchyNode;
			}

			public void AppendChild( IUIHierarchyNode p, IUIHierarchyNode ch )
			{
				// Grab p's child nodes.
				IUIHierarchyNodeList children = p.ChildNodes;

				// And add the new child.
				children.Add( ch );

				// Setup its parent node.
				((UIHierarchyNode)ch).parentNode = p;

				UIElement uie = ch.Node;
				if ( uie != null && (object)p != (object)uie )
					uie.Container = ch;
			}
		}

		private static Factory factory = new UIHierarchyNode.Factory();

		/// <summary>
		/// Returns the <see cref="UIElement"/> associated with this node.
		/// </summary>
		public UIElement Node { get { return thisNode; } }

		/// <summary>
		/// Returns the parent <see cref="UIHierarchyNode"/> of this node.
		/// </summary>
		public IUIHierarchyNode ParentNode { get { return parentNode; } }

		/// <summary>
		/// Returns the <see cref="IUIHierarchyNodeList"/> of child nodes for this node.
		/// </summary>
		public IUIHierarchyNodeList ChildNodes	
		{
			get { 
				if ( childNodes == null )
				{
					childNodes = new UIHierarchyNodeList();				
				}
				return childNodes;			
			}
		}

		/// <summary>
		/// Determines whether the <see cref="UIHierarchyNode"/> object has child nodes.
		/// </summary>
		public bool HasChildNodes		{ get	{ return childNodes != null && 0 != childNodes.Count; } }
		
		/// <summary>
		/// Returns a <see cref="IUIHierarchyBuilder"/> object that can be used to construct a heirarchy of <see cref= "UIHierarchyNode"/> objects.
		/// </summary>
		/// <returns>A new hierarchy builder</returns>
		public static IUIHierarchyBuilder GetHierarchyBuilder() { return factory; }

		private UIElement thisNode;
		private IUIHierarchyNode parentNode;
		private IUIHierarchyNodeList childNodes;
	}

	/// <summary>
	/// Collection of UIHierarchyNodes
	/// </summary>
	internal class UIHierarchyNodeList : CollectionBase, IUIHierarchyNodeList
	{
		internal UIHierarchyNodeList() { }
		internal UIHierarchyNodeList(IUIHierarchyNode[] siblings)
		{
			this.InnerList.AddRange(siblings);
		}

	#region CollectionBase-like members
		#region IList & ICollection members
		/// <summary>
		/// Returns the IUIHierarchyNode at the specifed index.
		/// </summary>
		public IUIHierarchyNode this[int index]
		{
			get	{ return InnerList[index] as IUIHierarchyNode; }
			set	{ this.InnerList[index] = value; }
		}
		#region ICollecion Members

		public bool IsFixedSize { get	{return InnerList.IsFixedSize;} }

		public bool IsReadOnly { get	{ return InnerList.IsReadOnly; } }

		public bool IsSynchronized { get { return InnerList.IsSynchronized; } }

		public object SyncRoot { get { return InnerList.SyncRoot; } }
		#endregion ICollection Members	
		#endregion IList & ICollection members
	#endregion CollectionBase-like members

	#region IUICollection Members

		IUIHierarchyNodeEnumerator IUIHierarchyNodeList.GetEnumerator()
		{ return new UIHierarchyNodeEnumerator( InnerList ); }

		int IUIHierarchyNodeList.Add( IUIHierarchyNode node )						{ return List.Add(node);		}
		bool IUIHierarchyNodeList.Contains( IUIHierarchyNode node )					{ return InnerList.Contains(node);	}

		public void CopyTo( Array array, int index )
		{ InnerList.CopyTo(array, index);	}

		int IUIHierarchyNodeList.IndexOf( IUIHierarchyNode node )					{ return InnerList.IndexOf( node );	}
		void IUIHierarchyNodeList.Insert( int index, IUIHierarchyNode node )		{ List.Insert( index,node );		}
		void IUIHierarchyNodeList.Remove( IUIHierarchyNode node )					{ List.Remove(node);					}
		void IUIHierarchyNodeList.RemoveAt( int index )								{ List.RemoveAt(index);				}

	#endregion IUICollection Members
	}

	internal class UIHierarchyNodeEnumerator : IUIHierarchyNodeEnumerator, IEnumerator
	{
		internal UIHierarchyNodeEnumerator( IList list ) 
		{ 
			if ( list != null )
			{
				innerList = list;
				initialCount = list.Count;
				this.Reset();
			}
			else
				throw new ArgumentNullException( "list" );
		}

		public IUIHierarchyNode Current 
		{
			get 
			{	
				if ( innerList.Count <= position || position < 0 )
				{
					throw new InvalidOperationException( SR.GetString( "LE_CannotIterateOutsideCollectionBounds" ) );
				}

				IUIHierarchyNode node = innerList[position] as IUIHierarchyNode;
				return node;
			}
		}

		object IEnumerator.Current { get { return Current; } }

		private static readonly int PRESTART_POSITION = -1;

		public bool MoveNext() 
		{
			if (initialCount != innerList.Count)
			{
				throw new InvalidOperationException( SR.GetString("LE_CollectionChangeInvalidatesIterator"));
			}

			return ++position < initialCount;
		}

		public void Reset() 
		{
			position = PRESTART_POSITION;
		}

		// Internal variables
		private IList innerList; 
		private int position;
		private int initialCount;
	}
}
