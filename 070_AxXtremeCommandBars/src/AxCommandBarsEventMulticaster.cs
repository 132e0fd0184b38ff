using System.Runtime.InteropServices;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Event binder for connection point interface _DCommandBarsEvents
    [ClassInterface(ClassInterfaceType.None)]
    public class AxCommandBarsEventMulticaster : XtremeCommandBars._DCommandBarsEvents
    {
        private AxCommandBars parent;

        public AxCommandBarsEventMulticaster(AxCommandBars parent)
        {
            this.parent = parent;
        }

        public virtual void Execute(XtremeCommandBars.CommandBarControl control)
        {
            _DCommandBarsEvents_ExecuteEvent e = new _DCommandBarsEvents_ExecuteEvent(control);
            parent.RaiseOnExecute(parent, e);
        }

        public virtual void ControlSelected(XtremeCommandBars.CommandBarControl control)
        {
            _DCommandBarsEvents_ControlSelectedEvent e = new _DCommandBarsEvents_ControlSelectedEvent(control);
            parent.RaiseOnControlSelected(parent, e);
        }
    }

    public class _DCommandBarsEvents_ExecuteEvent
    {
        public XtremeCommandBars.CommandBarControl control;

        public _DCommandBarsEvents_ExecuteEvent(XtremeCommandBars.CommandBarControl control)
        {
            this.control = control;
        }
    }

    public class _DCommandBarsEvents_ControlSelectedEvent
    {
        public XtremeCommandBars.CommandBarControl control;

        public _DCommandBarsEvents_ControlSelectedEvent(XtremeCommandBars.CommandBarControl control)
        {
            this.control = control;
        }
    }

    // Arguments of the command bars' (and command bars frame's) other events, which the stand-in control
    // does not raise; the delegates in AxCommandBarsEventMulticaster.cs name them.
    public class _DCommandBarsEvents_CommandBarKeyDownEvent { }
    public class _DCommandBarsEvents_ControlNotifyEvent { }
    public class _DCommandBarsEvents_ControlRButtonUpEvent { }
    public class _DCommandBarsEvents_CustomizationAddToolBarEvent { }
    public class _DCommandBarsEvents_CustomizationDeleteToolBarEvent { }
    public class _DCommandBarsEvents_CustomizationEvent { }
    public class _DCommandBarsEvents_CustomizationResetToolBarEvent { }
    public class _DCommandBarsEvents_GetActiveDocumentIDEvent { }
    public class _DCommandBarsEvents_GetClientBordersWidthEvent { }
    public class _DCommandBarsEvents_InitCommandsPopupEvent { }
    public class _DCommandBarsEvents_OLECompleteDragEvent { }
    public class _DCommandBarsEvents_OLEStartDragEvent { }
    public class _DCommandBarsEvents_RepositionAlignedControlsEvent { }
    public class _DCommandBarsEvents_ResizeClientEvent { }
    public class _DCommandBarsEvents_ToolBarContextMenuEvent { }
    public class _DCommandBarsEvents_ToolBarVisibleChangedEvent { }
    public class _DCommandBarsEvents_TrackingModeChangedEvent { }
    public class _DCommandBarsEvents_UpdateEvent { }
    public class _DCommandBarsFrameEvents_CommandBarKeyDownEvent { }
    public class _DCommandBarsFrameEvents_ControlNotifyEvent { }
    public class _DCommandBarsFrameEvents_ControlRButtonUpEvent { }
    public class _DCommandBarsFrameEvents_ControlSelectedEvent { }
    public class _DCommandBarsFrameEvents_CustomizationAddToolBarEvent { }
    public class _DCommandBarsFrameEvents_CustomizationDeleteToolBarEvent { }
    public class _DCommandBarsFrameEvents_CustomizationEvent { }
    public class _DCommandBarsFrameEvents_CustomizationResetToolBarEvent { }
    public class _DCommandBarsFrameEvents_ExecuteEvent { }
    public class _DCommandBarsFrameEvents_GetActiveDocumentIDEvent { }
    public class _DCommandBarsFrameEvents_GetClientBordersWidthEvent { }
    public class _DCommandBarsFrameEvents_InitCommandsPopupEvent { }
    public class _DCommandBarsFrameEvents_OLECompleteDragEvent { }
    public class _DCommandBarsFrameEvents_OLEStartDragEvent { }
    public class _DCommandBarsFrameEvents_RepositionAlignedControlsEvent { }
    public class _DCommandBarsFrameEvents_ResizeClientEvent { }
    public class _DCommandBarsFrameEvents_ToolBarContextMenuEvent { }
    public class _DCommandBarsFrameEvents_ToolBarVisibleChangedEvent { }
    public class _DCommandBarsFrameEvents_TrackingModeChangedEvent { }
    public class _DCommandBarsFrameEvents_UpdateEvent { }

    /// <summary>
    /// Represents a method that will handle the CommandBarKeyDown event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_CommandBarKeyDownEventHandler(object sender, _DCommandBarsEvents_CommandBarKeyDownEvent e);

    /// <summary>
    /// Represents a method that will handle the ControlNotify event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ControlNotifyEventHandler(object sender, _DCommandBarsEvents_ControlNotifyEvent e);

    /// <summary>
    /// Represents a method that will handle the ControlRButtonUp event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ControlRButtonUpEventHandler(object sender, _DCommandBarsEvents_ControlRButtonUpEvent e);

    /// <summary>
    /// Represents a method that will handle the ControlSelected event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ControlSelectedEventHandler(object sender, _DCommandBarsEvents_ControlSelectedEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationAddToolBar event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_CustomizationAddToolBarEventHandler(object sender, _DCommandBarsEvents_CustomizationAddToolBarEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationDeleteToolBar event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_CustomizationDeleteToolBarEventHandler(object sender, _DCommandBarsEvents_CustomizationDeleteToolBarEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationDlgCreated event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_CustomizationEventHandler(object sender, _DCommandBarsEvents_CustomizationEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationResetToolBar event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_CustomizationResetToolBarEventHandler(object sender, _DCommandBarsEvents_CustomizationResetToolBarEvent e);

    /// <summary>
    /// Represents a method that will handle the Execute event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ExecuteEventHandler(object sender, _DCommandBarsEvents_ExecuteEvent e);

    /// <summary>
    /// Represents a method that will handle the GetActiveDocumentID event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_GetActiveDocumentIDEventHandler(object sender, _DCommandBarsEvents_GetActiveDocumentIDEvent e);

    /// <summary>
    /// Represents a method that will handle the GetClientBordersWidth event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_GetClientBordersWidthEventHandler(object sender, _DCommandBarsEvents_GetClientBordersWidthEvent e);

    /// <summary>
    /// Represents a method that will handle the InitCommandsPopup event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_InitCommandsPopupEventHandler(object sender, _DCommandBarsEvents_InitCommandsPopupEvent e);

    /// <summary>
    /// Represents a method that will handle the OLECompleteDrag event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_OLECompleteDragEventHandler(object sender, _DCommandBarsEvents_OLECompleteDragEvent e);

    /// <summary>
    /// Represents a method that will handle the OLEStartDrag event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_OLEStartDragEventHandler(object sender, _DCommandBarsEvents_OLEStartDragEvent e);

    /// <summary>
    /// Represents a method that will handle the RepositionAlignedControls event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_RepositionAlignedControlsEventHandler(object sender, _DCommandBarsEvents_RepositionAlignedControlsEvent e);

    /// <summary>
    /// Represents a method that will handle the ResizeClient event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ResizeClientEventHandler(object sender, _DCommandBarsEvents_ResizeClientEvent e);

    /// <summary>
    /// Represents a method that will handle the ToolBarContextMenu event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ToolBarContextMenuEventHandler(object sender, _DCommandBarsEvents_ToolBarContextMenuEvent e);

    /// <summary>
    /// Represents a method that will handle the ToolBarVisibleChanged event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_ToolBarVisibleChangedEventHandler(object sender, _DCommandBarsEvents_ToolBarVisibleChangedEvent e);

    /// <summary>
    /// Represents a method that will handle the TrackingModeChanged event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_TrackingModeChangedEventHandler(object sender, _DCommandBarsEvents_TrackingModeChangedEvent e);

    /// <summary>
    /// Represents a method that will handle the Update event of a XtremeCommandBars.CommandBars.
    /// </summary>
    public delegate void _DCommandBarsEvents_UpdateEventHandler(object sender, _DCommandBarsEvents_UpdateEvent e);


    /// <summary>
    /// Represents a method that will handle the CommandBarKeyDown event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_CommandBarKeyDownEventHandler(object sender, _DCommandBarsFrameEvents_CommandBarKeyDownEvent e);

    /// <summary>
    /// Represents a method that will handle the ControlNotify event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ControlNotifyEventHandler(object sender, _DCommandBarsFrameEvents_ControlNotifyEvent e);

    /// <summary>
    /// Represents a method that will handle the ControlRButtonUp event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ControlRButtonUpEventHandler(object sender, _DCommandBarsFrameEvents_ControlRButtonUpEvent e);

    /// <summary>
    /// Represents a method that will handle the ControlSelected event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ControlSelectedEventHandler(object sender, _DCommandBarsFrameEvents_ControlSelectedEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationAddToolBar event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_CustomizationAddToolBarEventHandler(object sender, _DCommandBarsFrameEvents_CustomizationAddToolBarEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationDeleteToolBar event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_CustomizationDeleteToolBarEventHandler(object sender, _DCommandBarsFrameEvents_CustomizationDeleteToolBarEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationDlgCreated event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_CustomizationEventHandler(object sender, _DCommandBarsFrameEvents_CustomizationEvent e);

    /// <summary>
    /// Represents a method that will handle the CustomizationResetToolBar event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_CustomizationResetToolBarEventHandler(object sender, _DCommandBarsFrameEvents_CustomizationResetToolBarEvent e);

    /// <summary>
    /// Represents a method that will handle the Execute event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ExecuteEventHandler(object sender, _DCommandBarsFrameEvents_ExecuteEvent e);

    /// <summary>
    /// Represents a method that will handle the GetActiveDocumentID event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_GetActiveDocumentIDEventHandler(object sender, _DCommandBarsFrameEvents_GetActiveDocumentIDEvent e);

    /// <summary>
    /// Represents a method that will handle the GetClientBordersWidth event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_GetClientBordersWidthEventHandler(object sender, _DCommandBarsFrameEvents_GetClientBordersWidthEvent e);

    /// <summary>
    /// Represents a method that will handle the InitCommandsPopup event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_InitCommandsPopupEventHandler(object sender, _DCommandBarsFrameEvents_InitCommandsPopupEvent e);

    /// <summary>
    /// Represents a method that will handle the OLECompleteDrag event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_OLECompleteDragEventHandler(object sender, _DCommandBarsFrameEvents_OLECompleteDragEvent e);

    /// <summary>
    /// Represents a method that will handle the OLEStartDrag event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_OLEStartDragEventHandler(object sender, _DCommandBarsFrameEvents_OLEStartDragEvent e);

    /// <summary>
    /// Represents a method that will handle the RepositionAlignedControls event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_RepositionAlignedControlsEventHandler(object sender, _DCommandBarsFrameEvents_RepositionAlignedControlsEvent e);

    /// <summary>
    /// Represents a method that will handle the ResizeClient event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ResizeClientEventHandler(object sender, _DCommandBarsFrameEvents_ResizeClientEvent e);

    /// <summary>
    /// Represents a method that will handle the ToolBarContextMenu event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ToolBarContextMenuEventHandler(object sender, _DCommandBarsFrameEvents_ToolBarContextMenuEvent e);

    /// <summary>
    /// Represents a method that will handle the ToolBarVisibleChanged event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_ToolBarVisibleChangedEventHandler(object sender, _DCommandBarsFrameEvents_ToolBarVisibleChangedEvent e);

    /// <summary>
    /// Represents a method that will handle the TrackingModeChanged event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_TrackingModeChangedEventHandler(object sender, _DCommandBarsFrameEvents_TrackingModeChangedEvent e);

    /// <summary>
    /// Represents a method that will handle the Update event of a XtremeCommandBars.CommandBarsFrame.
    /// </summary>
    public delegate void _DCommandBarsFrameEvents_UpdateEventHandler(object sender, _DCommandBarsFrameEvents_UpdateEvent e);

}
