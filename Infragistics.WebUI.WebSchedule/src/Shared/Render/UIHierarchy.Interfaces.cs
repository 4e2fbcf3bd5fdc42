/*
 * Declares the contracts for building a tree over UI elements. A builder wraps each UIElement in a
 * node and attaches children to parents. Each node exposes its element, its parent and a typed
 * child list with a typed enumerator.
 */
using System;
using System.Collections;

namespace Infragistics.WebUI.Shared.Render
{
	public interface IUIHierarchyBuilder
	{
		IUIHierarchyNode CreateUIHierarchyNode(UIElement uie);
		void AppendChild(IUIHierarchyNode parent, IUIHierarchyNode child);
	}

	public interface IUIHierarchyNode
	{
		UIElement Node { get; }
		IUIHierarchyNode ParentNode { get; }
		IUIHierarchyNodeList ChildNodes { get; }
		bool HasChildNodes { get; }
	}

	public interface IUIHierarchyNodeEnumerator : IEnumerator
	{
		/// <summary>
		/// The new modifier hides the object-typed Current of IEnumerator, so callers get nodes
		/// without casting. Implementers must still supply both.
		/// </summary>
		new IUIHierarchyNode Current { get; }
	}

	public interface IUIHierarchyNodeList
	{
		int Count { get; }
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }
		bool IsSynchronized { get; }
		object SyncRoot { get; }
		IUIHierarchyNode this[int index] { get; set; }
		int Add(IUIHierarchyNode node);
		void Clear();
		bool Contains(IUIHierarchyNode node);
		void CopyTo(Array array, int index);
		IUIHierarchyNodeEnumerator GetEnumerator();
		int IndexOf(IUIHierarchyNode node);
		void Insert(int index, IUIHierarchyNode node);
		void Remove(IUIHierarchyNode node);
		void RemoveAt(int index);
	}
}
