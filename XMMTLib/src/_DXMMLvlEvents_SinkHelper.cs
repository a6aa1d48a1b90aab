namespace XMMTLib
{
  using System.Runtime.InteropServices;

  /// <summary>
  /// Event sink helper for _DXMMLvlEvents.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
  public sealed class _DXMMLvlEvents_SinkHelper : _DXMMLvlEvents
  {
    /// <summary>
    /// Reference to event delegate for OnLMouseDown event.
    /// </summary>
    public _DXMMLvlEvents_OnLMouseDownEventHandler m_OnLMouseDownDelegate;

    /// <summary>
    /// Reference to event delegate for OnLMouseUp event.
    /// </summary>
    public _DXMMLvlEvents_OnLMouseUpEventHandler m_OnLMouseUpDelegate;

    /// <summary>
    /// Reference to event delegate for OnLMouseMove event.
    /// </summary>
    public _DXMMLvlEvents_OnLMouseMoveEventHandler m_OnLMouseMoveDelegate;

    /// <summary>
    /// Reference to event delegate for OnRMouseDown event.
    /// </summary>
    public _DXMMLvlEvents_OnRMouseDownEventHandler m_OnRMouseDownDelegate;

    /// <summary>
    /// Reference to event delegate for OnRMouseUp event.
    /// </summary>
    public _DXMMLvlEvents_OnRMouseUpEventHandler m_OnRMouseUpDelegate;

    /// <summary>
    /// Reference to event delegate for OnRMouseMove event.
    /// </summary>
    public _DXMMLvlEvents_OnRMouseMoveEventHandler m_OnRMouseMoveDelegate;

    /// <summary>
    /// Cookie to this event sink
    /// </summary>
    public int m_dwCookie;

    /// <summary>
    /// Event OnLMouseDown
    /// </summary>
    public void OnLMouseDown(short nFlags)
    {
      // The provider sets one handler field per sink, so on any sink five of these methods find
      // null and drop the event without error.
      if (this.m_OnLMouseDownDelegate != null)
      {
        // nFlags goes to the handler unchanged.
        this.m_OnLMouseDownDelegate.Invoke(nFlags);
        return;
      }
    }

    /// <summary>
    /// Event OnLMouseUp
    /// </summary>
    public void OnLMouseUp(short nFlags)
    {
      // Same rule: the event is forwarded only if this sink was created for OnLMouseUp.
      if (this.m_OnLMouseUpDelegate != null)
      {
        this.m_OnLMouseUpDelegate.Invoke(nFlags);
        return;
      }
    }

    /// <summary>
    /// Event OnLMouseMove
    /// </summary>
    public void OnLMouseMove(short nFlags)
    {
      if (this.m_OnLMouseMoveDelegate != null)
      {
        this.m_OnLMouseMoveDelegate.Invoke(nFlags);
        return;
      }
    }

    /// <summary>
    /// Event OnRMouseDown
    /// </summary>
    public void OnRMouseDown(short nFlags)
    {
      // Dropped unless this sink was created for OnRMouseDown.
      if (this.m_OnRMouseDownDelegate != null)
      {
        this.m_OnRMouseDownDelegate.Invoke(nFlags);
        return;
      }
    }

    /// <summary>
    /// Event OnRMouseUp
    /// </summary>
    public void OnRMouseUp(short nFlags)
    {
      if (this.m_OnRMouseUpDelegate != null)
      {
        this.m_OnRMouseUpDelegate.Invoke(nFlags);
        return;
      }
    }

    /// <summary>
    /// Event OnRMouseMove
    /// </summary>
    public void OnRMouseMove(short nFlags)
    {
      if (this.m_OnRMouseMoveDelegate != null)
      {
        this.m_OnRMouseMoveDelegate.Invoke(nFlags);
        return;
      }
    }

    /// <summary>
    /// Default constructor.
    /// </summary>
    internal _DXMMLvlEvents_SinkHelper()
    {
      // The cookie stays 0 until the provider stores the value from Advise. Unadvise later needs
      // that exact value, so it must not be changed.
      this.m_dwCookie = 0;
      this.m_OnLMouseDownDelegate = null;
      this.m_OnLMouseUpDelegate = null;
      this.m_OnLMouseMoveDelegate = null;
      this.m_OnRMouseDownDelegate = null;
      this.m_OnRMouseUpDelegate = null;
      this.m_OnRMouseMoveDelegate = null;
      return;
    }
  }
}
