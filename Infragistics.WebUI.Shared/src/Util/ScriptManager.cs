/*
 * Wraps System.Web.UI.ScriptManager for the page of the current request, and uses reflection where
 * it needs members of UpdatePanel or of a manager subclass. Init caches three facts per request in
 * HttpContext.Items under one key: the page, the type of its script manager, and whether the
 * request is an async postback. GetScriptManagerType and IsInAsyncPostBack read that cache, and it
 * is rebuilt when a different page asks. The Register methods return false and register nothing
 * when the page has no script manager. The UpdatePanel checks walk up a control's parents and
 * match panels by the suffix of their type name.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web;

namespace Infragistics.WebUI.Shared.Util
{
    #region ScriptManager

    public class ScriptManager
    {
        #region consts

        private const string ScriptKey = "IG_SCRIPT_MAN_KEY";

        #endregion //consts

        #region Properties

        #region ScriptMembers

        /// <summary>
        /// Holds a three-element array: [0] the page, [1] the script manager type or null, [2] the
        /// async postback flag. With no HttpContext, the getter returns null and the setter stores
        /// nothing.
        /// </summary>
        private static object[] ScriptMembers
        {
            get
            {
                HttpContext context = HttpContext.Current;

                if (context == null || context.Items == null)
                    return null;

                return context.Items[ScriptKey] as object[];
            }
            set
            {
                HttpContext context = HttpContext.Current;

                if (context == null || context.Items == null)
                    return;

                context.Items[ScriptKey] = value;
            }
        }

        #endregion //ScriptMembers

        #region IsCDNEnabled

        public DefaultableBoolean IsCDNEnabled(System.Web.UI.Page page)
        {
            System.Web.UI.ScriptManager manager = System.Web.UI.ScriptManager.GetCurrent(page);
            Type t = manager != null ? manager.GetType() : null;

            // Reads InfragisticsCDN.EnableCDN through reflection only when the current manager's
            // full type name matches, and unboxes the value as int. A value of 1 gives True, 0
            // breaks out to NotSet, and any other value gives False. With no manager, another
            // manager type, or a null InfragisticsCDN, the result is NotSet.
            if (t != null && t.FullName == "Infragistics.Web.UI.WebScriptManager")
            {
                object cdn = t.GetProperty("InfragisticsCDN").GetValue(manager, null);
                if (cdn != null)
                {
                    object cdnEnabled = cdn.GetType().GetProperty("EnableCDN").GetValue(cdn, null);

                    switch ((int)cdnEnabled)
                    {
                        
                        case 1:
                            {
                                return DefaultableBoolean.True;
                            }
                       
                        case 0:
                            {
                                break;
                            }

                        default:
                            {
                                return DefaultableBoolean.False;
                            }
                    }
                }
            }
            return DefaultableBoolean.NotSet;
        }

        #endregion //IsCDNEnabled

        #region IsCDNScripCombiningEnabled

        public DefaultableBoolean IsCDNScripCombiningEnabled(System.Web.UI.Page page)
        {
            System.Web.UI.ScriptManager manager = System.Web.UI.ScriptManager.GetCurrent(page);
            Type t = manager != null ? manager.GetType() : null;

            if (t != null && t.FullName == "Infragistics.Web.UI.WebScriptManager")
            {
                object cdn = t.GetProperty("InfragisticsCDN").GetValue(manager, null);
                if (cdn != null)
                {
                    // This is the same lookup as IsCDNEnabled, but on EnableCombining, with the
                    // same mapping: 1 gives True, 0 gives NotSet, and anything else gives False.
                    object cdnEnabled = cdn.GetType().GetProperty("EnableCombining").GetValue(cdn, null);

                    switch ((int)cdnEnabled)
                    {

                        case 1:
                            {
                                return DefaultableBoolean.True;
                            }

                        case 0:
                            {
                                break;
                            }

                        default:
                            {
                                return DefaultableBoolean.False;
                            }
                    }
                }
            }
            return DefaultableBoolean.NotSet;
        }

        #endregion //IsCDNScripCombiningEnabled

        #region Init

        private static void Init(System.Web.UI.Page page)
        {
            System.Web.UI.ScriptManager manager = System.Web.UI.ScriptManager.GetCurrent(page);
            // Overwrites the whole cached entry for this page. With no ScriptManager on the page,
            // the type is null and the async flag is false.
            ScriptMembers = new object[] {
				page, 
				manager == null ? null : manager.GetType(),
				manager != null && manager.IsInAsyncPostBack
			};
        }

        #endregion //Init

        #region GetScriptManagerType

        internal static Type GetScriptManagerType(System.Web.UI.Page page)
        {
            if (page == null)
            {
                return null;
            }

            // The page is compared by reference. A second call for the same page in one request
            // reuses the cached type, while a call for another page resets the entry.
            if (ScriptMembers != null && ScriptMembers[0] == page)
            {
                return ScriptMembers[1] as Type;
            }

            Init(page);

            // ScriptMembers is still null here only when there is no HttpContext, since the setter
            // in Init then stored nothing.
            if (ScriptMembers == null)
            {
                return null;
            }


            return ScriptMembers[1] as Type;
        }

        #endregion //GetScriptManagerType

        #region IsInAsyncPostBack

        public bool IsInAsyncPostBack(System.Web.UI.Page page)
        {
            if (page == null)
            {
                return false;
            }

            // Uses the same cache rule as GetScriptManagerType, so both methods share one Init per
            // page per request.
            if (ScriptMembers != null && ScriptMembers[0] == page)
            {
                return ((bool)ScriptMembers[2]);
            }

            Init(page);

            if (ScriptMembers == null)
            {
                return false;
            }

            return (bool)ScriptMembers[2];
        }

        #endregion //IsInAsyncPostBack

        #region IsInsideUpdatePanelAndAsyncPostBack

        public bool IsInsideUpdatePanelAndAsyncPostBack(System.Web.UI.Control control)
        {
            System.Web.UI.Page page = control != null ? control.Page : null;

            // A null control gives a null page, so IsInAsyncPostBack returns false before
            // IsInsideUpdatePanel would dereference the control.
            if (!IsInAsyncPostBack(page))
                return false;

            return IsInsideUpdatePanel(control);
        }

        public bool IsInsideUpdatePanelAndAsyncPostBack(System.Web.UI.Control control, bool checkIfTriggered)
        {
            // With false, any ancestor panel counts during an async postback.
            if (!checkIfTriggered)
                return this.IsInsideUpdatePanelAndAsyncPostBack(control);

            System.Web.UI.Page page = control != null ? control.Page : null;

            if (!this.IsInAsyncPostBack(page))
                return false;

            // Walks the ancestors only, starting at the parent. Each ancestor whose full type name
            // ends with ".Web.UI.UpdatePanel" (case-sensitive) is tested, and if a panel fails
            // every test the walk continues to outer panels.
            while ((control = control.Parent) != null)
            {
                Type t = control.GetType();
                string name = t == null ? null : t.FullName;

                if (name != null && name.EndsWith(".Web.UI.UpdatePanel", false, System.Globalization.CultureInfo.InvariantCulture))
                {
                    // A panel that is already being partially rendered counts at once.
                    if ((bool)t.GetProperty("IsInPartialRendering").GetValue(control, null))
                        return true;

                    // We need to change behavior so if the update panel does not require an update and is not
                    // the trigger for the postback then we should not treat it specially.


                    System.Reflection.PropertyInfo requiresUpdatePI = t.GetProperty("RequiresUpdate", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance);
                    // RequiresUpdate is non-public, so it is looked up with NonPublic binding, and
                    // this test is skipped when the property is not found.
                    if (requiresUpdatePI != null)
                    {
                        bool requiresUpdate = (bool)requiresUpdatePI.GetValue(control, null);

                        if (requiresUpdate == true)
                            return true;
                    }

                    // Next comes the postback source. The panel's non-public ScriptManager
                    // property gives the manager, whose public AsyncPostBackSourceElementID names
                    // the control that started the postback.
                    System.Web.UI.Control scriptManager = (System.Web.UI.Control)t.GetProperty("ScriptManager", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(control, null);
                    Type scriptManagerType = scriptManager.GetType();
                    string triggerID = (string)scriptManagerType.GetProperty("AsyncPostBackSourceElementID", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public).GetValue(scriptManager, null);

                    if (!string.IsNullOrEmpty(triggerID))
                    {
                        // The ID is resolved from the page root. If it does not resolve, this
                        // panel cannot be tied to the trigger and the walk moves on.
                        System.Web.UI.Control c = page.FindControl(triggerID);


                        // if the update panel is not a parent of the trigger then it's not
                        // the postback trigger
                        if (c != null)
                        {
                            System.Web.UI.Control parent = c.Parent;
                            // The panel counts when it is an ancestor of the control that caused
                            // the postback.
                            while (parent != control && parent != null)
                            {
                                parent = parent.Parent;
                            }

                            if (parent == control)
                                return true;


                            // TFS8540/8132 - in 3.5sp1 UpdatePanel's have a Triggers collection for those
                            // cases where the parent of the update panel was specified for the postback
                            // trigger.
                            IEnumerable triggers = (IEnumerable)t.GetProperty("Triggers").GetValue(control, null);
                            // Otherwise, an entry in the panel's Triggers collection whose
                            // ControlID equals the source control's ID property also counts.
                            foreach (object trigger in triggers)
                            {
                                Type triggerType = trigger.GetType();
                                string triggerCID = (string)triggerType.GetProperty("ControlID").GetValue(trigger, null);

                                if (triggerCID == c.ID)
                                    return true;
                            }
                        }
                    }
                }
            }

            // Reached when no ancestor panel met any of the tests, or when no ancestor panel was
            // found.
            return false;
        }

        public bool IsInsideUpdatePanel(System.Web.UI.Control control)
        {
            // Any ancestor with the UpdatePanel type-name suffix returns true, whatever the
            // postback state. The control itself is not tested, and it must not be null.
            while ((control = control.Parent) != null)
            {
                Type t = control.GetType();
                string name = t == null ? null : t.FullName;

                if (name != null && name.EndsWith(".Web.UI.UpdatePanel", false, System.Globalization.CultureInfo.InvariantCulture))
                    return true;
            }

            return false;
        }

        #endregion //IsInsideUpdatePanel

        #region RegisterClientScriptResource

        public bool RegisterClientScriptResource(System.Web.UI.Page page, System.Web.UI.Control control, Type type, String resource)
        {
            // The cached type only decides whether a manager exists; the manager instance is
            // fetched fresh below.
            Type manager = GetScriptManagerType(page);

            if (manager == null)
            {
                return false;
            }

            // When script combining is on and a manager is present, the resource is added to that
            // manager's Scripts as a ScriptReference named by the resource and by the display name
            // of the type's assembly. Otherwise it is registered through the static ScriptManager
            // API against the control.
            if (ClientScript._enableScriptCombining)
            {
                System.Web.UI.ScriptManager scrMgr = System.Web.UI.ScriptManager.GetCurrent(page);

                if (scrMgr != null)
                {
                    System.Reflection.Assembly asm = type.Assembly;
                    System.Web.UI.ScriptReference script = new System.Web.UI.ScriptReference(resource, asm.ToString());
                    scrMgr.Scripts.Add(script);
                    return true;
                }
            }

            System.Web.UI.ScriptManager.RegisterClientScriptResource(control, type, resource);

            return true;
        }

        #endregion //RegisterClientScriptResource

        #region RegisterClientScriptInclude

        public bool RegisterClientScriptInclude(System.Web.UI.Page page, System.Web.UI.Control control, Type type, String key, String script)
        {
            Type manager = GetScriptManagerType(page);

            if (manager == null)
                return false;

            // The static API registers a given type and key pair once per page, so repeat calls
            // with the same key add nothing.
            System.Web.UI.ScriptManager.RegisterClientScriptInclude(control, type, key, script);
            return true;
        }

        #endregion //RegisterClientScriptInclude

        #region RegisterStartupScript

        public bool RegisterStartupScript(System.Web.UI.Control control, Type type, String key, String script)
        {
            // control.Page is read directly, so control must not be null, and a control that is
            // not on a page yields false.
            Type manager = GetScriptManagerType(control.Page);

            if (manager == null)
                return false;

            // Because addScriptTags is false, the script text is emitted as given and must carry
            // its own script tags.
            System.Web.UI.ScriptManager.RegisterStartupScript(control, type, key, script, false);
            return true;
        }

        #endregion //RegisterStartupScript




        #endregion //Methods
    }

    #endregion //ScriptManager
}
