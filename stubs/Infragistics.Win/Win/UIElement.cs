// Stand-in for Infragistics.Win.UIElement: the result of a hit test on one of the controls.
// An element knows its control, its rectangle, its parent element and the object it shows
// (row, cell, column, node ...). Written from its callers.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public class UIElement
    {
        readonly object context;
        readonly object selectable;
        readonly object[] more;

        public UIElement(UIElement parent, Control control, Rectangle rect, object context)
            : this(parent, control, rect, context, null) { }

        /// <param name="context">what GetContext() answers</param>
        /// <param name="selectable">the item a click on this element selects</param>
        /// <param name="more">further objects GetContext(Type) may answer with</param>
        public UIElement(UIElement parent, Control control, Rectangle rect, object context, object selectable, params object[] more)
        {
            Parent = parent; Control = control; Rect = rect; this.context = context; this.selectable = selectable; this.more = more;
        }

        public UIElement Parent { get; private set; }
        public Control Control { get; private set; }
        public Rectangle Rect { get; protected set; }
        public Rectangle RectInsideBorders { get { return Rect; } }

        /// <summary>Hit test: a control's root element answers with the deepest element under the point.</summary>
        public virtual UIElement ElementFromPoint(Point point)
        {
            return Rect.Contains(point) ? this : null;
        }

        /// <summary>The object this element (or the nearest ancestor with one) shows.</summary>
        public object GetContext()
        {
            for (UIElement e = this; e != null; e = e.Parent)
                if (e.context != null) return e.context;
            return null;
        }

        /// <summary>The nearest object of the given type shown by this element or one of its ancestors.</summary>
        public object GetContext(Type type)
        {
            for (UIElement e = this; e != null; e = e.Parent)
            {
                if (e.context != null && type.IsInstanceOfType(e.context)) return e.context;
                if (e.selectable != null && type.IsInstanceOfType(e.selectable)) return e.selectable;
                if (e.more != null) foreach (object o in e.more) if (o != null && type.IsInstanceOfType(o)) return o;
            }
            return null;
        }

        public UIElement GetAncestor(Type type)
        {
            for (UIElement e = this; e != null; e = e.Parent)
                if (type.IsInstanceOfType(e)) return e;
            return null;
        }

        public virtual object SelectableItem { get { return selectable; } }
    }

    public class UIElementEventArgs : EventArgs
    {
        public UIElementEventArgs(UIElement element) { Element = element; }
        public UIElement Element { get; private set; }
    }

    public delegate void UIElementEventHandler(object sender, UIElementEventArgs e);
}
