// A stand-in for DevExpress XtraReports' end-user designer events and enums, written from the project's callers.
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DevExpress.XtraReports.UserDesigner
{
    public enum ReportState { None, Opening, Opened, Changed, Saved, Closing }

    public enum CommandVisibility { None = 0, Verb = 1, ContextMenu = 2, Toolbar = 4, All = 7 }

    /// <summary>
    /// This enum holds only part of the library's ReportCommand members. Its numeric values, which
    /// UICommands turns into command ids, need not match the library's.
    /// </summary>
    public enum ReportCommand
    {
        None, NewReport, NewReportWizard, OpenFile, SaveFile, SaveFileAs, SaveAll, Close, CloseReport, Exit,
        Undo, Redo, Cut, Copy, Paste, Delete, SelectAll,
        AlignLeft, AlignVerticalCenters, AlignRight, AlignTop, AlignHorizontalCenters, AlignBottom, AlignToGrid,
        SizeToControlWidth, SizeToGrid, SizeToControlHeight, SizeToControl,
        HorizSpaceMakeEqual, HorizSpaceIncrease, HorizSpaceDecrease, HorizSpaceConcatenate,
        VertSpaceMakeEqual, VertSpaceIncrease, VertSpaceDecrease, VertSpaceConcatenate,
        CenterHorizontally, CenterVertically, BringToFront, SendToBack,
        FontBold, FontItalic, FontUnderline, ForeColor, BackColor,
        JustifyLeft, JustifyCenter, JustifyRight, JustifyJustify,
        ShowTabbedInterface, ShowWindowInterface, MdiCascade, MdiTileHorizontal, MdiTileVertical,
        ZoomIn, ZoomOut, Zoom, AddNewDataSource
    }

    public class ReportStateEventArgs : EventArgs
    {
        public ReportStateEventArgs(ReportState state) { ReportState = state; }
        public ReportState ReportState { get; private set; }
    }
    public delegate void ReportStateEventHandler(object sender, ReportStateEventArgs e);

    public class DesignerLoadedEventArgs : EventArgs
    {
        public DesignerLoadedEventArgs(IDesignerHost host) { DesignerHost = host; }
        public IDesignerHost DesignerHost { get; private set; }
    }
    public delegate void DesignerLoadedEventHandler(object sender, DesignerLoadedEventArgs e);

    public class FilterControlPropertiesEventArgs : EventArgs
    {
        public FilterControlPropertiesEventArgs(IComponent control, IDictionary properties)
        {
            Control = control;
            Properties = properties;
        }
        public IComponent Control { get; private set; }
        public IDictionary Properties { get; private set; }
    }
    public delegate void FilterControlPropertiesEventHandler(object sender, FilterControlPropertiesEventArgs e);

    public interface ICommandHandler
    {
        void HandleCommand(ReportCommand command, object[] args, ref bool handled);
        bool CanHandleCommand(ReportCommand command);
    }
}
