/*
 * Exposes a fixed build time and stamper name as read-only static properties.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
    public static class Timestamp
    {
        /// <summary>
        /// Each read builds a new DateTime from the same constant tick count.
        /// </summary>
        static public System.DateTime BuildAt { get { return new System.DateTime(639311059228525247); } }
        static public string TimeStampedBy { get { return "MoveTool"; } }
    }

}
