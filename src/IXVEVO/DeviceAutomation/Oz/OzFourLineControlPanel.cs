namespace IXVEVO.DeviceAutomation.Oz
{
  using System;
  using System.Linq;
  using System.Drawing;

  /// <summary>
  /// Responsible for interacting with the control panel of an
  /// <see cref="OzFourLineDevice"/>.
  /// </summary>
  /// <remarks>
  /// <para>This class can only identify an interpret on-screen
  /// widgets in applications that use the IXVEVO Widget Kit and 
  /// that properly implement the IXVEVO Widget Jack 2 API.</para>
  /// </remarks>
  public sealed class OzFourLineControlPanel : IJavaScriptExecutor
  {
    private readonly OzControlPanelService _controlPanelService;
    private readonly OzBrowserService _browserService;

    /// <summary>
    /// adminPassword may be null. The short OzFourLineDevice constructors pass null, and it is
    /// handed to the browser service as is.
    /// </summary>
    internal OzFourLineControlPanel(DeviceNetworkAddress address, Snmp snmp, string adminPassword)
    {
      if (address == null)
      {
        throw new ArgumentNullException(nameof(address));
      }
      
      if (snmp == null)
      {
        throw new ArgumentNullException(nameof(snmp));
      }
      
      // Each panel gets its own service, which sends the SNMP unlock on its first call.
      _controlPanelService = new OzControlPanelService(snmp);
      _browserService = new OzBrowserService(address, adminPassword);
    }

    /// <summary>
    /// Simulates an arbitrary key press.
    /// </summary>
    /// <param name="key">The key.</param>
    public void PressKey(OzHardKey key)
    {
      // Hard keys go through the same SNMP OID that screen presses use.
      _controlPanelService.PressKey(key);
    }

    /// <summary>
    /// Simulates pressing the Menu key.
    /// </summary>
    public void PressMenu()
    {
      _controlPanelService.PressKey(OzHardKey.Menu);
    }

    /// <summary>
    /// Simulates pressing the Select key.
    /// </summary>
    public void PressSelect()
    {
      _controlPanelService.PressKey(OzHardKey.Select);
    }

    /// <summary>
    /// Simulates pressing the Up key.
    /// </summary>
    public void PressUp()
    {
      _controlPanelService.PressKey(OzHardKey.Up);
    }

    /// <summary>
    /// Simulates pressing the Down key.
    /// </summary>
    public void PressDown()
    {
      _controlPanelService.PressKey(OzHardKey.Down);
    }

    /// <summary>
    /// Simulates pressing the Back key.
    /// </summary>
    public void PressBack()
    {
      // The Back key is sent as OzHardKey.Return.
      _controlPanelService.PressKey(OzHardKey.Return);
    }

    /// <summary>
    /// Capture the current contents of the control panel display.
    /// </summary>
    /// <returns>The control panel display image.</returns>
    public Image ScreenCapture()
    {
      // The image comes from the SNMP display stream, not from the browser service.
      Image image = _controlPanelService.ScreenCapture();
      return image;
    }

    /// <summary>
    /// Executes custom JavaScript within the Internal Pages frame.
    /// </summary>
    /// <param name="script">The JavaScript code to execute.</param>
    /// <returns>The return value of the JavaScript, as a string.</returns>
    public string ExecuteJavaScript(string script)
    {
      // null is passed as uiContextId, and OzBrowserService decides which context applies.
      string result = _browserService.ExecuteJavaScript(null, script);
      return result;
    }

    /// <summary>
    /// Executes custom JavaScript within the Internal Pages frame.
    /// </summary>
    /// <param name="uiContextId">The UI context ID on which to execute the JavaScript.</param>
    /// <param name="script">The JavaScript code to execute.</param>
    /// <returns>The return value of the JavaScript, as a string.</returns>
    public string ExecuteJavaScript(string uiContextId, string script)
    {
      string result = _browserService.ExecuteJavaScript(uiContextId, script);
      return result;
    }

    /// <summary>
    /// Executes custom JavaScript within the Internal Pages frame.
    /// </summary>
    /// <param name="script">The JavaScript code to execute.</param>
    /// <param name="browserIdleWaitTime">The maximum length of time to wait for a browser request to
    /// complete before giving up.</param>
    /// <returns>The return value of the JavaScript, as a string.</returns>
    public string ExecuteJavaScript(string script, TimeSpan browserIdleWaitTime)
    {
      string result = _browserService.ExecuteJavaScript(null, script, browserIdleWaitTime);
      return result;
    }

    /// <summary>
    /// Executes custom JavaScript within the Internal Pages frame.
    /// </summary>
    /// <param name="uiContextId">The UI context ID on which to execute the JavaScript.</param>
    /// <param name="script">The JavaScript code to execute.</param>
    /// <param name="browserIdleWaitTime">The maximum length of time to wait for a browser request to
    /// complete before giving up.</param>
    /// <returns>The return value of the JavaScript, as a string.</returns>
    public string ExecuteJavaScript(string uiContextId, string script, TimeSpan browserIdleWaitTime)
    {
      string result = _browserService.ExecuteJavaScript(uiContextId, script, browserIdleWaitTime);
      return result;
    }
  }
}
