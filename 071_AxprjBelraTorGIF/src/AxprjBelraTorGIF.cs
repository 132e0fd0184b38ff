/*
 * Exposes an ActiveX control to Windows Forms by forwarding each property and the ShowAbout method
 * to the control's COM interface once the host has attached it. The host calls AttachInterfaces to
 * fill ocx and CreateSink to connect the event sink; until ocx is set, every member throws
 * InvalidActiveXStateException. Events run the other way: the control calls the multicaster, which
 * raises the matching .NET event on the host with the host as sender. DetachSink disconnects that
 * connection again.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.ComponentModel;
namespace AxprjBelraTorGIF
{
  /// <summary>
  /// DefaultEvent makes the designer create a ClickEvent handler when the control is
  /// double-clicked.
  /// </summary>
  [DesignTimeVisible(true), DefaultEvent("ClickEvent")]
  [AxHost.ClsidAttribute("{409f8691-04de-44ee-94c4-9a918385ae96}")]
  public class AxBelraTorGIF : AxXtremeCommandBars.ManagedAxHost
  {
    /// <summary>
    /// Stays null until AttachInterfaces succeeds, and each accessor checks it before forwarding.
    /// </summary>
    private prjBelraTorGIF._BelraTorGIF ocx;
    private AxBelraTorGIFEventMulticaster eventMulticaster;
    /// <summary>
    /// Holds the connection-point link made in CreateSink, which DetachSink later disconnects.
    /// </summary>
    private ConnectionPointCookie cookie;
    public AxBelraTorGIF()
      : base("409f8691-04de-44ee-94c4-9a918385ae96")
    {
      // Routes the host's About box request to ShowAbout, which throws if the control is not yet
      // attached.
      SetAboutBoxDelegate(new AboutBoxDelegate(ShowAbout));
    }
    /// <summary>
    /// Hidden keeps the designer from writing this and the other forwarded properties into
    /// generated form code, so their values come only from runtime assignments.
    /// </summary>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027078)]
    public virtual string Filename
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(Filename), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.Filename;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(Filename), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.Filename = value;
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027077)]
    public virtual int FrameStart
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(FrameStart), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.FrameStart;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(FrameStart), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.FrameStart = value;
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027076)]
    public virtual int FrameEnd
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(FrameEnd), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.FrameEnd;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(FrameEnd), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.FrameEnd = value;
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027075)]
    public virtual int Speed
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(Speed), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.Speed;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(Speed), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.Speed = value;
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027074)]
    public virtual bool LoopAnimation
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(LoopAnimation), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.LoopAnimation;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(LoopAnimation), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.LoopAnimation = value;
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027073)]
    public virtual bool PauseAnimation
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(PauseAnimation), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.PauseAnimation;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(PauseAnimation), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.PauseAnimation = value;
      }
    }
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), DispId(1745027072)]
    public virtual int CurrentFrame
    {
      get
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(CurrentFrame), AxHost.ActiveXInvokeKind.PropertyGet);
        return ocx.CurrentFrame;
      }
      set
      {
        if (ocx == null)
          throw new AxHost.InvalidActiveXStateException(nameof(CurrentFrame), AxHost.ActiveXInvokeKind.PropertySet);
        ocx.CurrentFrame = value;
      }
    }
    public event EventHandler ClickEvent;
    public event EventHandler DblClick;
    public event __BelraTorGIF_KeyPressEventHandler KeyPressEvent;
    public virtual void ShowAbout()
    {
      if (ocx == null)
        throw new AxHost.InvalidActiveXStateException("ShowAbout", AxHost.ActiveXInvokeKind.MethodInvoke);
      ocx.ShowAbout();
    }
    protected override void CreateSink()
    {
      try
      {
        eventMulticaster = new AxBelraTorGIFEventMulticaster(this);
        // Registers the multicaster with the control under the source interface; any failure is
        // swallowed, which leaves the host without events.
        cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(prjBelraTorGIF.__BelraTorGIF));
      }
      catch (Exception)
      {
      }
    }
    protected override void DetachSink()
    {
      try
      {
        // Exceptions from disconnecting are swallowed, so teardown continues even if the
        // connection is already gone.
        cookie.Disconnect();
      }
      catch (Exception)
      {
      }
    }
    protected override void AttachInterfaces()
    {
      try
      {
        // If the cast or GetOcx fails, the exception is swallowed and ocx stays null, so later
        // property or method calls throw InvalidActiveXStateException instead.
        ocx = (prjBelraTorGIF._BelraTorGIF)GetOcx();
      }
      catch (Exception)
      {
      }
    }
    /// <summary>
    /// With no subscribers, the null check makes the raise a no-op, and the same pattern holds for
    /// the other two raise methods.
    /// </summary>
    internal void RaiseOnClickEvent(object sender, EventArgs e)
    {
      if (ClickEvent != null)
        ClickEvent(sender, e);
    }
    internal void RaiseOnDblClick(object sender, EventArgs e)
    {
      if (DblClick != null)
        DblClick(sender, e);
    }
    internal void RaiseOnKeyPressEvent(object sender, __BelraTorGIF_KeyPressEvent e)
    {
      if (KeyPressEvent != null)
        KeyPressEvent(sender, e);
    }
  }
  /// <summary>
  /// Carries the key code as a public mutable field so handlers can overwrite it before it is
  /// returned to the control.
  /// </summary>
  public class __BelraTorGIF_KeyPressEvent
  {
    public short keyAscii;
    public __BelraTorGIF_KeyPressEvent(short keyAscii)
    {
      this.keyAscii = keyAscii;
    }
  }
  /// <summary>
  /// ClassInterface None means COM sees only the implemented source interface, not a generated
  /// class interface.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  public class AxBelraTorGIFEventMulticaster : prjBelraTorGIF.__BelraTorGIF
  {
    private AxBelraTorGIF parent;
    public AxBelraTorGIFEventMulticaster(AxBelraTorGIF parent)
    {
      this.parent = parent;
    }
    /// <summary>
    /// Called by the control through the connection point, then forwarded to the host with the host
    /// as sender.
    /// </summary>
    public virtual void Click()
    {
      var e = new EventArgs();
      parent.RaiseOnClickEvent(parent, e);
    }
    public virtual void DblClick()
    {
      var e = new EventArgs();
      parent.RaiseOnDblClick(parent, e);
    }
    /// <summary>
    /// The key code arrives by reference, so a handler's change is visible to the control after
    /// this returns.
    /// </summary>
    public virtual void KeyPress(ref short keyAscii)
    {
      var e = new __BelraTorGIF_KeyPressEvent(keyAscii);
      parent.RaiseOnKeyPressEvent(parent, e);
      // Copying back completes the round trip; for example, a handler that sets keyAscii to 0
      // makes the control receive 0 in place of the original code.
      keyAscii = e.keyAscii;
    }
  }
  /// <summary>
  /// Handler signature used by KeyPressEvent, receiving the host as sender and the mutable key
  /// event object.
  /// </summary>
  public delegate void __BelraTorGIF_KeyPressEventHandler(object sender, __BelraTorGIF_KeyPressEvent e);
}
