/*
 * Base for render elements arranged in a tree of hierarchy nodes: each element keeps its node in
 * container, and that node's child list gives the child elements. InitializeRenderer and
 * InitializeView walk the whole subtree to give every element the same renderer and control. They
 * should run before Render, whose style helpers read that renderer. Render then visits children in
 * list order, and the Enabled setter pushes a changed value down the tree.
 */
using System;
using System.ComponentModel;
using System.Web.UI;
using Infragistics.WebUI.WebControls;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.Shared.Render
{
	/// <summary>
	/// The definition of the UIElement class.
	/// </summary>
	public abstract class UIElement
	{
		/// <summary>
		/// Bit masks over one int. Foreground's bits include all of Font's, and All covers bits 0
		/// to 30, the union of the others.
		/// </summary>
		[ Flags ]
		protected enum StyleAttributes
		{
			None			=	0x00000000,
			Foreground      =   0x0000FFF0,
			Border			=	0x0000000F,
			Font			=	0x000000F0,
			Background		=	0x7FFF0000,
			All				=	0x7FFFFFFF
		}

		protected class UIElementImplementation
		{
			public IUIHierarchyBuilder GetHierarchyBuilder()
			{
				return UIHierarchyNode.GetHierarchyBuilder();
			}
		}

		/// <summary>
		/// One shared instance serves every element unless a subclass overrides Implementation.
		/// </summary>
		private	static UIElementImplementation impl = new UIElementImplementation();

		protected UIElement()
		{ 
			this.target = null;
			this.enabled = true;
		}

		/// <summary>
		/// The builder's CreateUIHierarchyNode also stores the new node in this element's
		/// Container, so the element sits in the tree as a parentless node once this returns.
		/// </summary>
		protected UIElement( object target, out IUIHierarchyNode node )
		{
			this.target = target;
			this.enabled = true;
			node = Implementation.GetHierarchyBuilder().CreateUIHierarchyNode( this );
		}

		internal IUIHierarchyNode Container
		{
			get { return container; }
			set { container = value; }
		}

		protected int Depth
		{
			get	
			{ 
				// Counts the ancestors of the container: -1 without a node, 0 for a parentless
				// node. For a node whose parent has no parent, the loop runs once and gives 1.
				int depth = -1; 
				if ( container != null )
				{
					depth = depth + 1;
					IUIHierarchyNode uiHierarchyNode;
					for( uiHierarchyNode = container; uiHierarchyNode.ParentNode != null; uiHierarchyNode = uiHierarchyNode.ParentNode )
					{
						depth = depth + 1;
					}
				}
				return depth;
			}
		}

		public bool Enabled
		{
			get	{	return this.enabled; }
			set 
			{
				// Only take action if the value is changing.
				if ( value != this.enabled )
				{
					//  We must cascade this value to our children (if they exist), 
					//  but only if the value passed in differs from our current value.
					if ( this.container != null && this.container.HasChildNodes )
						this.CascadeChangeEnabled( this.container.ChildNodes, value );

					// Set after the cascade. Each child's setter acts only when its own value
					// differs, so a child already holding the new value stops the cascade for its
					// own subtree.
					this.enabled = value;
				}
			}
		}

		protected virtual UIElementImplementation Implementation
		{
			get { return UIElement.impl; }
		}

		protected internal string Key
		{
			set { this.key = value; }
			get { return this.key; }
		}

		public object Target { get { return target; } }

		private void CascadeChangeEnabled( IUIHierarchyNodeList children, bool enabledState )
		{
			foreach( IUIHierarchyNode uiHierarchyNode in children )
			{
				UIElement node = uiHierarchyNode.Node;
				node.Enabled = enabledState;
			}
		}

		/// <summary>
		/// Recurses through every descendant, so one call on the top element reaches the whole
		/// tree. RenderStyle by key needs the renderer set here, and the merge helpers return
		/// styles unmerged until then.
		/// </summary>
		public void InitializeRenderer( SmartRenderer renderer )
		{
			this.renderer = renderer;
			if ( this.container != null && this.container.HasChildNodes )
			{
				IUIHierarchyNodeList children = this.container.ChildNodes;
				foreach( IUIHierarchyNode child in children )
				{
					UIElement childNode = child.Node;
					childNode.InitializeRenderer( renderer );
				}
			}
		}

		/// <summary>
		/// Stores the control in viewStyles for this element and every descendant, by the same
		/// recursion as InitializeRenderer.
		/// </summary>
		public void InitializeView( Control control )
		{
			viewStyles = control;

			if ( container != null && container.HasChildNodes)
			{
				IUIHierarchyNodeList children = this.container.ChildNodes;
				foreach( IUIHierarchyNode child in children )
				{
					UIElement childNode = child.Node;
					childNode.InitializeView( control );
				}
			}
		}

		/// <summary>
		/// Writes nothing when no renderer has been set.
		/// </summary>
		protected virtual void RenderStyle( HtmlTextWriter sink, Style style )
		{
			if ( renderer != null )
				renderer.RenderStyle( sink, style );
		}

		/// <summary>
		/// Needs a renderer from InitializeRenderer. A key with no structural style writes nothing,
		/// and a found style goes through the virtual overload so subclass overrides apply.
		/// </summary>
		protected void RenderStyle( HtmlTextWriter sink, string structuralKey )
		{
			Style style = renderer.GetStructuralStyle( structuralKey );
			if ( style != null )
				this.RenderStyle( sink, style );
		}

		/// <summary>
		/// Without a renderer the first style comes back unmerged.
		/// </summary>
		protected Style AppendStyle( Style style1, Style style2 )
		{
			if ( renderer != null )
				return renderer.AppendStyle( style1, style2 );

			return style1;
		}

		/// <summary>
		/// Falls back to style1 as is when there is no renderer or the key has no structural style.
		/// </summary>
		protected Style AppendStyle( Style style1, string structuralKey )
		{
			if ( renderer != null )
			{
				Style style2 = renderer.GetStructuralStyle( structuralKey );
				if ( style2 != null )
					return renderer.AppendStyle( style1, style2 );
			}
			return style1;
		}

		/// <summary>
		/// Writes only the children's output, so an element without a node or without children
		/// writes nothing here. Each child renders its own subtree, then PostRenderChild runs
		/// before the next sibling.
		/// </summary>
		public virtual void Render( HtmlTextWriter sink )
		{
			if ( container != null )
			{
				IUIHierarchyNode node = container;
				if ( node.HasChildNodes )
				{
					foreach( IUIHierarchyNode uiHierarchyNode in node.ChildNodes )
					{
						UIElement childNode = uiHierarchyNode.Node;
						if ( ShouldRenderChild( childNode ) )
						{
							childNode.Render( sink );
							PostRenderChild( sink, childNode );
						}
					}
				}
			}
		}

		/// <summary>
		/// The default filter skips only null child elements.
		/// </summary>
		protected virtual bool ShouldRenderChild( UIElement child )
		{
			return null != child;
		}

		protected virtual void PostRenderChild( HtmlTextWriter sink, UIElement child )
		{ 
		}

		/// <summary>
		/// Requires a node in container. Returns null when there are no children, and an index
		/// outside the list throws from the list's indexer.
		/// </summary>
		public UIElement ChildNode( int index )
		{
			IUIHierarchyNode node = container;

			if ( node.HasChildNodes)
			{
				IUIHierarchyNodeList children = node.ChildNodes;
				IUIHierarchyNode child = children[index];
				return child.Node;	
			}

			return null;
		}

		#region NEW_3.51
		/// <summary>
		/// Unlike the other constructors, creates no node up front; the Children collection creates
		/// one for this element on its first Add.
		/// </summary>
		public UIElement( object target)
		{
			this.target = target;
			this.enabled = true;
			this.children = new UIElementsCollection( this );
		}

		/// <summary>
		/// Null for elements built with the other two constructors.
		/// </summary>
		public UIElementsCollection Children
		{ get { return this.children; } }
		#endregion NEW_3.51

		[ EditorBrowsable( EditorBrowsableState.Never ) ]
		protected IUIHierarchyNode container;
		protected System.Web.UI.Control viewStyles;
		private UIElementsCollection children;
		private object target;
		private string key;
		private bool enabled;
		private SmartRenderer renderer;
	}
}
