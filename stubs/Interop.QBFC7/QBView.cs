// Stand-in for the COM objects of Interop.QBFC7 (QuickBooks desktop's request/response SDK), written
// from the calls of GarroNex.PlugIn.QBI. One QBView serves any of the SDK's interfaces (Types.cs)
// over plain data: an element is a Dictionary<string, object> keyed by member name, a list is a
// List<object>, a value is one entry of its element. Request objects create their elements on first
// use; returned objects (ret) answer null for what QuickBooks did not send, as the SDK does.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

namespace Interop.QBFC7
{
    internal sealed class QBView : RealProxy, IRemotingTypeInfo
    {
        readonly Type type;
        internal readonly object Data;   // element: Dictionary, list: List<object>, value: the owning Dictionary
        readonly string key;             // value only: its name in Data
        readonly bool ret;

        QBView(Type type, object data, string key, bool ret) : base(type)
        {
            this.type = type; Data = data; this.key = key; this.ret = ret;
        }

        internal static object Make(Type type, object data, bool ret) { return new QBView(type, data, null, ret).GetTransparentProxy(); }
        internal static T Make<T>(object data, bool ret) { return (T)Make(typeof(T), data, ret); }
        internal static QBView Of(object proxy) { return proxy == null ? null : RemotingServices.GetRealProxy(proxy) as QBView; }

        public string TypeName { get { return type.FullName; } set { } }
        public bool CanCastTo(Type toType, object o) { return toType.IsAssignableFrom(type); }

        public override IMessage Invoke(IMessage msg)
        {
            IMethodCallMessage call = (IMethodCallMessage)msg;
            try
            {
                return new ReturnMessage(Call((MethodInfo)call.MethodBase, call.Args), null, 0, call.LogicalCallContext, call);
            }
            catch (Exception ex)
            {
                return new ReturnMessage(ex, call);
            }
        }

        object Call(MethodInfo m, object[] args)
        {
            Type rt = m.ReturnType;
            if (m.DeclaringType == typeof(object))
            {
                switch (m.Name)
                {
                    case "Equals": return Of(args[0]) != null && Of(args[0]).Data == Data && Of(args[0]).key == key;
                    case "GetHashCode": return Data.GetHashCode() ^ (key ?? "").GetHashCode();
                    case "GetType": return type;
                    default: return type.Name;
                }
            }
            if (key != null)
            {
                IDictionary<string, object> owner = (IDictionary<string, object>)Data;
                object v;
                switch (m.Name)
                {
                    case "SetValue": owner[key] = args[0]; return null;
                    case "IsSet": return owner.ContainsKey(key);
                    case "GetValue": return owner.TryGetValue(key, out v) ? Coerce(v, rt) : Default(rt);
                    case "GetAsString": return owner.TryGetValue(key, out v) ? AsString(v) : "";
                }
            }
            else if (Data is List<object>)
            {
                List<object> list = (List<object>)Data;
                switch (m.Name)
                {
                    case "get_Count": return list.Count;
                    case "GetAt":
                        object item = list[(int)args[0]];
                        return item is Dictionary<string, object> ? Make(rt, item, ret) : item;
                    case "Add": list.Add(args[0]); return null;
                    case "Append":
                        Dictionary<string, object> added = new Dictionary<string, object>();
                        list.Add(added);
                        return Make(rt, added, ret);
                }
            }
            else
            {
                Dictionary<string, object> element = (Dictionary<string, object>)Data;
                if (m.Name.StartsWith("Append") && m.Name.EndsWith("Rq"))
                    return ((QBMsgSet)element[QBMsgSet.Key]).Append(m.Name.Substring(6, m.Name.Length - 8), rt);
                if (m.Name == "ClearRequests")
                {
                    ((QBMsgSet)element[QBMsgSet.Key]).Requests.Clear();
                    return null;
                }
                if (m.Name.StartsWith("set_"))
                {
                    element[m.Name.Substring(4)] = args[0];
                    return null;
                }
                if (m.Name.StartsWith("get_"))
                {
                    string name = m.Name.Substring(4);
                    object v;
                    bool has = element.TryGetValue(name, out v);
                    if (typeof(IQBValueBase).IsAssignableFrom(rt))
                        return has || !ret ? new QBView(rt, element, name, ret).GetTransparentProxy() : null;
                    if (rt.IsInterface)
                    {
                        if (!has)
                        {
                            if (ret)
                                return null;
                            v = typeof(IQBListBase).IsAssignableFrom(rt) ? (object)new List<object>() : new Dictionary<string, object>();
                            element[name] = v;
                        }
                        return Make(rt, v, ret);
                    }
                    return has ? Coerce(v, rt) : Default(rt);
                }
            }
            // A member that none of the branches above serves throws NotSupportedException,
            // whereas the SDK's objects implement every member of their interfaces.
            throw new NotSupportedException("QBFC stand-in: " + type.Name + "." + m.Name + " is not served.");
        }

        static object Default(Type t) { return t.IsValueType && t != typeof(void) ? Activator.CreateInstance(t) : null; }

        internal static object Coerce(object v, Type t)
        {
            if (v == null || t == typeof(object) || t.IsInstanceOfType(v))
                return v;
            if (t.IsEnum)
                return v is string ? Enum.Parse(t, (string)v) : Enum.ToObject(t, v);
            return Convert.ChangeType(v, t, CultureInfo.InvariantCulture);
        }

        // As the SDK writes a value into qbXML: enums by their name less the lower-case prefix (atBank: "Bank").
        internal static string AsString(object v)
        {
            if (v is Enum)
                return v.ToString().TrimStart("abcdefghijklmnopqrstuvwxyz".ToCharArray());
            if (v is DateTime)
                return ((DateTime)v).ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture);
            if (v is bool)
                return (bool)v ? "true" : "false";
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }
    }
}
