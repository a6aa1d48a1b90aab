namespace XMMTLib
{
  using System.Runtime.InteropServices;

  /// <summary>
  /// Event sink helper for _DXMMXYEvents.
  /// </summary>
  [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
  public sealed class _DXMMXYEvents_SinkHelper : _DXMMXYEvents
  {
    /// <summary>
    /// Reference to event delegate for OnLButtonClick event.
    /// </summary>
    public _DXMMXYEvents_OnLButtonClickEventHandler m_OnLButtonClickDelegate;

    /// <summary>
    /// Reference to event delegate for OnRButtonClick event.
    /// </summary>
    public _DXMMXYEvents_OnRButtonClickEventHandler m_OnRButtonClickDelegate;

    /// <summary>
    /// Cookie to this event sink
    /// </summary>
    public int m_dwCookie;

    /// <summary>
    /// Event OnLButtonClick
    /// </summary>
    public void OnLButtonClick(short x, short y)
    {
      // A click is dropped without error when no handler is set for it.
      if (this.m_OnLButtonClickDelegate != null)
      {
        // x and y arrive as 16-bit values, so they fit in -32768..32767. A click at (120, 45)
        // reaches the handler as (120, 45).
        this.m_OnLButtonClickDelegate.Invoke(x, y);
        return;
      }
    }

    /// <summary>
    /// Event OnRButtonClick
    /// </summary>
    public void OnRButtonClick(short x, short y)
    {
      if (this.m_OnRButtonClickDelegate != null)
      {
        this.m_OnRButtonClickDelegate.Invoke(x, y);
        return;
      }
    }

    /// <summary>
    /// Default constructor.
    /// </summary>
    internal _DXMMXYEvents_SinkHelper()
    {
      // m_dwCookie keeps 0 until the connection cookie is assigned.
      this.m_dwCookie = 0;
      this.m_OnLButtonClickDelegate = null;
      this.m_OnRButtonClickDelegate = null;
      return;
    }
  }
}
