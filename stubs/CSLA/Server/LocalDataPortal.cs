// Stand-in for the server side of the 1.x-style CSLA data portal, written from its callers:
// runs in process; makes the business object named by the criteria and calls its own
// DataPortal_Create / DataPortal_Fetch / DataPortal_Update / DataPortal_Delete.
using System;
using System.Reflection;
using System.Runtime.ExceptionServices;

namespace CSLA.Server
{
    public static class LocalDataPortal
    {
        private const BindingFlags InstanceMembers = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        /// <summary>The business class a criteria object is for: the class the criteria class is declared in.</summary>
        public static Type BusinessType(object criteria)
        {
            if (criteria == null) throw new ArgumentNullException("criteria");
            Type t = criteria.GetType().DeclaringType;
            if (t == null) throw new ArgumentException("Criteria class " + criteria.GetType().FullName + " is not nested in a business class");
            return t;
        }

        public static object CreateInstance(Type type)
        {
            return Activator.CreateInstance(type, true);
        }

        public static object Create(Type type, object criteria)
        {
            object obj = CreateInstance(type);
            CallMethod(obj, "DataPortal_Create", criteria);
            return obj;
        }

        public static object Fetch(Type type, object criteria)
        {
            object obj = CreateInstance(type);
            CallMethod(obj, "DataPortal_Fetch", criteria);
            return obj;
        }

        public static object Update(object obj)
        {
            CallMethod(obj, "DataPortal_Update");
            return obj;
        }

        public static void Delete(Type type, object criteria)
        {
            object obj = CreateInstance(type);
            CallMethod(obj, "DataPortal_Delete", criteria);
        }

        /// <summary>Calls the object's own (most derived) method of that name and arity.</summary>
        public static object CallMethod(object obj, string method, params object[] args)
        {
            MethodInfo m = FindMethod(obj.GetType(), method, args.Length);
            if (m == null) throw new NotSupportedException(obj.GetType().FullName + " has no method " + method);
            try
            {
                return m.Invoke(obj, args);
            }
            catch (TargetInvocationException ex)
            {
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
                throw;
            }
        }

        private static MethodInfo FindMethod(Type type, string name, int argCount)
        {
            for (Type t = type; t != null; t = t.BaseType)
            {
                foreach (MethodInfo m in t.GetMethods(InstanceMembers | BindingFlags.DeclaredOnly))
                {
                    if (m.Name == name && m.GetParameters().Length == argCount) return m;
                }
            }
            return null;
        }
    }
}
