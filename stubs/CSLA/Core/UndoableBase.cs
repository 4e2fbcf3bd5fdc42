// Stand-in for the n-level undo of the 1.x-style CSLA framework, written from its callers:
// BeginEdit takes a snapshot of the object's own fields (children take their own), CancelEdit
// puts the last snapshot back, ApplyEdit drops it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Reflection;

namespace CSLA.Core
{
    /// <summary>Implemented by editable objects and collections that take part in n-level undo.</summary>
    public interface IUndoableObject
    {
        void CopyState();
        void UndoChanges();
        void AcceptChanges();
    }

    [Serializable()]
    public abstract class UndoableBase : BindableBase, IUndoableObject
    {
        [NonSerialized()]
        private Stack<object[]> mStateStack;

        private static readonly Dictionary<Type, FieldInfo[]> mFieldCache = new Dictionary<Type, FieldInfo[]>();

        /// <summary>How many edits are open on this object.</summary>
        protected int EditLevel { get { return mStateStack == null ? 0 : mStateStack.Count; } }

        /// <summary>The undoable fields: those declared by the business classes, not by this framework.</summary>
        internal static FieldInfo[] UndoableFields(Type type)
        {
            lock (mFieldCache)
            {
                FieldInfo[] result;
                if (mFieldCache.TryGetValue(type, out result)) return result;
                List<FieldInfo> list = new List<FieldInfo>();
                Assembly framework = typeof(UndoableBase).Assembly;
                for (Type t = type; t != null && t.Assembly != framework; t = t.BaseType)
                {
                    foreach (FieldInfo f in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                    {
                        if (f.IsNotSerialized) continue;
                        if (typeof(Delegate).IsAssignableFrom(f.FieldType)) continue;
                        if (f.IsDefined(typeof(NotUndoableAttribute), false)) continue;
                        list.Add(f);
                    }
                }
                result = list.ToArray();
                mFieldCache[type] = result;
                return result;
            }
        }

        /// <summary>Extra state of the framework's own classes (flags, rules) kept with each snapshot.</summary>
        internal virtual object GetBaseState() { return null; }
        internal virtual void SetBaseState(object state) { }

        void IUndoableObject.CopyState() { CopyState(); }
        void IUndoableObject.UndoChanges() { UndoChanges(); }
        void IUndoableObject.AcceptChanges() { AcceptChanges(); }

        protected internal void CopyState()
        {
            FieldInfo[] fields = UndoableFields(GetType());
            object[] state = new object[fields.Length + 1];
            for (int i = 0; i < fields.Length; i++)
            {
                object value = fields[i].GetValue(this);
                state[i] = value;
                IUndoableObject child = value as IUndoableObject;
                if (child != null) child.CopyState();
            }
            state[fields.Length] = GetBaseState();
            if (mStateStack == null) mStateStack = new Stack<object[]>();
            mStateStack.Push(state);
        }

        protected internal void UndoChanges()
        {
            if (EditLevel == 0) return;
            object[] state = mStateStack.Pop();
            FieldInfo[] fields = UndoableFields(GetType());
            for (int i = 0; i < fields.Length; i++)
            {
                if (!fields[i].IsInitOnly) fields[i].SetValue(this, state[i]);
                IUndoableObject child = state[i] as IUndoableObject;
                if (child != null) child.UndoChanges();
            }
            SetBaseState(state[fields.Length]);
        }

        protected internal void AcceptChanges()
        {
            if (EditLevel == 0) return;
            mStateStack.Pop();
            foreach (FieldInfo f in UndoableFields(GetType()))
            {
                IUndoableObject child = f.GetValue(this) as IUndoableObject;
                if (child != null) child.AcceptChanges();
            }
        }
    }
}
