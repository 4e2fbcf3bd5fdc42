/*
 * Declares a delegate type with the standard sender-and-EventArgs handler signature.
 */
using System;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;

using System.Windows.Forms;
using GARRATO.GarroNex.BLL;
using A;

using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinToolbars;

using log4net;
namespace GarroNex
{
	/// <summary>
	/// Any void method taking an object and an EventArgs fits this delegate.
	/// </summary>
	public delegate void WorkorderUpdated(object sender, EventArgs e);
}
