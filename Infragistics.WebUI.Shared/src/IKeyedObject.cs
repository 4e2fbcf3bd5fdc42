using System;

namespace Infragistics.WebUI.Shared
{
    /// <summary>
    /// An object with a key that can live in a <see cref="KeyedObjectCollectionBase"/>.
    /// </summary>
    public interface IKeyedObject
    {
        string Key { get; }

        void OnAddedToCollection(KeyedObjectCollectionBase primaryCollection);

        void OnRemovedFromCollection(KeyedObjectCollectionBase primaryCollection);
    }

    /// <summary>
    /// A view-stateful object with a key.
    /// </summary>
    public interface IKeyedStateObject
    {
        string Key { get; set; }
    }

    /// <summary>
    /// Tri-state boolean whose NotSet value lets a default apply.
    /// </summary>
    public enum DefaultableBoolean
    {
        Default = 0,
        True = 1,
        False = 2,
        NotSet = Default,
    }

    /// <summary>
    /// A control that can render itself (or part of itself) into a smart callback response.
    /// </summary>
    public interface ISmartCallbackRender
    {
        System.IO.StringWriter Render(System.Collections.Hashtable context);
    }
}
