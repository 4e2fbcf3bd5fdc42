/*
 * Exposes an element's child nodes as elements. Add places the parent and child in the hierarchy,
 * creating a node for either when missing, and caches the parent's child-node list. Until the
 * first Add that list is null, so enumeration yields nothing, while the indexer, CopyTo, Clear and
 * the removal methods need an Add first.
 */
using System;
using System.Collections;

namespace Infragistics.WebUI.Shared.Render
{
	public class UIElementsCollection
	{
		private IUIHierarchyNodeList list;
		private UIElement parent;

		internal UIElementsCollection( UIElement parent )
		{
			this.parent = parent;
		}

		public bool IsReadOnly { get { return false; } }

		public UIElementEnumerator GetEnumerator()
		{
			return new UIElementEnumerator( list );
		}

		public void CopyTo(System.Array array, int index )
		{
			list.CopyTo(array, index);	
		}

		public UIElement this[int index] { get { return this.list[index].Node; } }

		/// <summary>
		/// Appending also sets the child's parent node and Container. The result is the child's
		/// position in the list, for example 0 for the first Add.
		/// </summary>
		internal int Add( UIElement uie )
		{
			IUIHierarchyBuilder builder = UIHierarchyNode.GetHierarchyBuilder();

			IUIHierarchyNode parentNode = this.parent.Container;

			if (parent.Container == null)
				parentNode = UIHierarchyNode.GetHierarchyBuilder().CreateUIHierarchyNode( this.parent );
			else
				parentNode = parent.Container;

			IUIHierarchyNode node;
			
			if (uie.Container == null)
				node = UIHierarchyNode.GetHierarchyBuilder().CreateUIHierarchyNode( uie );
			else
				node = uie.Container;

			builder.AppendChild( parentNode, node );

			if (this.list == null)
				this.list = parentNode.ChildNodes;

			return this.list.IndexOf( node );
		}

		/// <summary>
		/// The first pass gives every element a node before any of them is appended.
		/// </summary>
		public void AddRange( UIElement[] uiElements )
		{
			foreach (UIElement uie in uiElements)
			{
	          if (uie.Container == null)
					UIHierarchyNode.GetHierarchyBuilder().CreateUIHierarchyNode( uie );
			}

			foreach (UIElement uie in uiElements)
				this.Add( uie );
		}

		public void Clear()
		{
			this.list.Clear();	
		}

		public void RemoveAt( int index )
		{
			this.list.RemoveAt( index );	
		}

		public void Remove( UIElement value )
		{
			this.list.Remove( value.Container );
		}
	}

	public class UIElementEnumerator : IEnumerator
	{
		private IUIHierarchyNodeList list;
		private IUIHierarchyNodeEnumerator enumerator;

		internal UIElementEnumerator( IUIHierarchyNodeList list )
		{
			this.list = list;
			this.enumerator = list == null ? null : list.GetEnumerator();
		
		}

		/// <summary>
		/// Valid only after MoveNext has returned true.
		/// </summary>
		public object Current { get { return this.enumerator.Current.Node; } }

		/// <summary>
		/// With no list there is no enumerator, so this returns false at once.
		/// </summary>
		public bool MoveNext()
		{
			return this.enumerator != null && this.enumerator.MoveNext();
		}

		public void Reset()
		{ 
			if (this.enumerator != null)
				this.enumerator.Reset();
		}
	}
}
