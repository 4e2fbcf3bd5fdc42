// Stand-in for the broken-rules list of the 1.x-style CSLA framework, written from its callers:
// rules are asserted by name, a broken rule stays listed until asserted as unbroken, and the UI
// binds the list (ListChanged) and asks for the rule of a bound property.
using System;
using System.Text;
using CSLA.Core;

namespace CSLA.Validation
{
    [Serializable()]
    public class BrokenRules
    {
        [Serializable()]
        public struct Rule
        {
            private string mName;
            private string mDescription;
            private string mProperty;

            internal Rule(string name, string description, string property)
            {
                mName = name;
                mDescription = description;
                mProperty = property;
            }

            public string Name { get { return mName; } }
            public string Description { get { return mDescription; } }
            public string Property { get { return mProperty; } }

            public override string ToString() { return mDescription; }
        }

        [Serializable()]
        public class RulesCollection : BindableCollectionBase
        {
            internal RulesCollection()
            {
                AllowFind = true;
            }

            public Rule this[int index] { get { return (Rule)List[index]; } }

            /// <summary>The first broken rule of the property; an empty rule (null description) when none is broken.</summary>
            public Rule get_RuleForProperty(string property)
            {
                foreach (Rule r in List)
                {
                    if (r.Property == property) return r;
                }
                return new Rule();
            }

            internal int IndexOf(string name)
            {
                for (int i = 0; i < InnerList.Count; i++)
                {
                    if (((Rule)InnerList[i]).Name == name) return i;
                }
                return -1;
            }

            internal void Add(Rule rule) { List.Add(rule); }

            internal void Set(int index, Rule rule) { List[index] = rule; }

            internal bool Contains(string name) { return IndexOf(name) >= 0; }

            internal void Remove(string name)
            {
                int i = IndexOf(name);
                if (i >= 0) List.RemoveAt(i);
            }

            internal Rule[] ToArray()
            {
                Rule[] a = new Rule[InnerList.Count];
                InnerList.CopyTo(a);
                return a;
            }

            internal void Load(Rule[] rules)
            {
                InnerList.Clear();
                InnerList.AddRange(rules);
                OnListChanged(new System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.Reset, 0));
            }
        }

        private RulesCollection mRules = new RulesCollection();

        /// <summary>Marks the rule broken when isBroken is true, else clears it.</summary>
        public void Assert(string rule, string description, string property, bool isBroken)
        {
            int i = mRules.IndexOf(rule);
            if (isBroken)
            {
                Rule r = new Rule(rule, description, property);
                if (i < 0) mRules.Add(r);
                else if (mRules[i].Description != description || mRules[i].Property != property) mRules.Set(i, r);
            }
            else if (i >= 0)
            {
                mRules.Remove(rule);
            }
        }

        public void Assert(string rule, string description, bool isBroken)
        {
            Assert(rule, description, "", isBroken);
        }

        public bool IsBroken(string rule) { return mRules.Contains(rule); }

        public bool IsValid { get { return mRules.Count == 0; } }

        public int Count { get { return mRules.Count; } }

        public RulesCollection GetBrokenRules() { return mRules; }

        internal Rule[] Snapshot() { return mRules.ToArray(); }

        internal void Restore(Rule[] rules) { mRules.Load(rules); }

        /// <summary>The descriptions of the broken rules, one a line.</summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            foreach (Rule r in mRules)
            {
                sb.AppendLine(r.Description);
            }
            return sb.ToString();
        }
    }
}
