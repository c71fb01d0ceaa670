/*
 * Drives a device's control panel over SNMP: it reads the active screen and widget count, walks
 * the widget table into a WidgetCollection, and sends screen touches or hard-key codes by setting
 * one key-press object. Every SNMP access goes through CallSnmp, which on the first call of each
 * instance first writes a password object and remembers that in a flag. The press, typing and
 * scrolling methods find widgets by re-reading the whole widget table, often in a poll loop
 * through Wait. They then touch each widget at the centre of its bounds. Screen capture reads the
 * display contents as a stream and turns it into an image.
 */
namespace IXVEVO.DeviceAutomation.Oz
{
  using System;
  using System.Collections.Generic;
  using System.Drawing;
  using System.IO;
  using System.Linq;

  /// <summary>
  /// Service for controlling control panel apps running on Oz
  /// devices.
  /// </summary>
  internal sealed class OzControlPanelService
  {
    private const string _activeScreenIdOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.4.1.9.66.0";
    private const string _widgetCountOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.4.1.9.107.0";
    private const string _controlPanelKeyPressOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2.66.0";
    private const string _controlPanelDisplayContentsOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2.65.1";
    private const string _controlPanelDisplayContentsCrcOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.1.2.64";

    private const string _printEngineWJ2WidgetOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.4.1.9.108";
    
    private const string _printEngineTestPasswordOid = "1.3.6.1.4.1.11.2.3.9.4.2.1.4.1.9.1.0";
    private const int _protectedObjectPassword = 12765;

    private readonly Snmp _snmp;

    /// <summary>
    /// How long each Press overload polls for its widget before it throws WidgetNotFoundException.
    /// </summary>
    private readonly TimeSpan _pressSearchTime = TimeSpan.FromSeconds(3);

    /// <summary>
    /// Set by CallSnmp only after the password Set returns, and never reset, so the unlock runs at
    /// most once per instance; if that Set throws, the flag stays false and the next call tries
    /// again.
    /// </summary>
    private bool _protectedObjectsEnabled = false;

    public OzControlPanelService(Snmp snmp)
    {
      _snmp = snmp ?? throw new ArgumentNullException(nameof(snmp));
    }

    /// <summary>
    /// Used as the polled value in WaitForScreen.
    /// </summary>
    public int ActiveScreenId()
    {
      int id = CallSnmp((n) =>
      {
        return n.Get<int>(_activeScreenIdOid);
      });

      return id;
    }

    public int GetWidgetCount()
    {
      int widgetCount = CallSnmp((n) =>
      {
        return n.Get<int>(_widgetCountOid);
      });

      return widgetCount;
    }

    public WidgetCollection GetWidgets()
    {
      Logger.Trace("Retrieving widgets from device.");
      // Each call is a full walk of the widget subtree, so every poll in the WaitForWidget
      // overloads and every step of typing and scrolling costs one walk.
      IEnumerable<SnmpOidValue> rawWidgets = CallSnmp((n) =>
      {
        return n.Walk(_printEngineWJ2WidgetOid);
      });

      WidgetCollection widgets = WidgetFactory.GetWidgets(rawWidgets);
      return widgets;
    }

    public void Press(int id)
    {
      // Polls for up to three seconds; a null result means no widget matched in that time and
      // becomes WidgetNotFoundException below.
      Widget widget = WaitForWidget(id, _pressSearchTime);

      if (widget != null)
      {
        Press(widget);
      }
      else
      {
        throw new WidgetNotFoundException(string.Format("Could not find widget with id {0}.", id));
      }
    }

    public void Press(params int[] ids)
    {
      if (ids == null)
      {
        throw new ArgumentNullException(nameof(ids));
      }
      
      // ids is checked first because it is used both in the search and in the error message.
      Widget widget = WaitForWidget(ids, _pressSearchTime);

      if (widget != null)
      {
        Press(widget);
      }
      else
      {
        throw new WidgetNotFoundException("Could not find widget with id in (" + string.Join(", ", ids) + ").");
      }
    }

    public void Press(string text)
    {
      Widget widget = WaitForWidget(text, _pressSearchTime);

      if (widget != null)
      {
        Press(widget);
      }
      else
      {
        throw new WidgetNotFoundException("Could not find widget with text '" + text + "'.");
      }
    }

    public void Press(string text, StringMatch match)
    {
      Widget widget = WaitForWidget(text, match, _pressSearchTime);

      if (widget != null)
      {
        Press(widget);
      }
      else
      {
        throw new WidgetNotFoundException("Could not find widget with text '" + text + "'.");
      }
    }

    public void Press(string propertyName, string propertyValue)
    {
      if (propertyName == null)
      {
        throw new ArgumentNullException(nameof(propertyName));
      }
      
      Widget widget = WaitForWidget(propertyName, propertyValue, _pressSearchTime);

      if (widget != null)
      {
        Press(widget);
      }
      else
      {
        throw new WidgetNotFoundException("Could not find widget with property " + propertyName + " = '" + propertyValue + "'.");
      }
    }

    public void Press(string propertyName, string propertyValue, StringMatch match)
    {
      if (propertyName == null)
      {
        throw new ArgumentNullException(nameof(propertyName));
      }
      
      Widget widget = WaitForWidget(propertyName, propertyValue, match, _pressSearchTime);

      if (widget != null)
      {
        Press(widget);
      }
      else
      {
        throw new WidgetNotFoundException("Could not find widget with property " + propertyName + " = '" + propertyValue + "'.");
      }
    }

    /// <summary>
    /// Every locating overload ends here; the touch lands on the widget's centre as computed by
    /// CenterOf.
    /// </summary>
    public void Press(Widget widget)
    {
      if (widget == null)
      {
        throw new ArgumentNullException(nameof(widget));
      }
      
      Logger.Debug(string.Format("Pressing widget {0}.", widget));
      PressScreen(CenterOf(widget));
    }

    public void PressScreen(Coordinate coordinate)
    {
      // Packs the point into one int: bit 0x8000 is always set, Y is shifted up by 16 bits, and X
      // is ORed into the low bits after masking with 0xfffff. For X = 100, Y = 50 the value is
      // 0x8000 | 0x320000 | 0x64 = 0x328064.
      int encodedCoordinate = 0x8000;
      encodedCoordinate |= coordinate.Y << 16;
      encodedCoordinate |= coordinate.X & 0xfffff;
      Logger.Trace(string.Format("Pressing coordinate {0}.", coordinate));
      CallSnmp((n) =>
      {
        return n.Set(_controlPanelKeyPressOid, encodedCoordinate);
      });
    }

    public void PressKey(OzHardKey key)
    {
      // None is rejected because it names no key to send.
      if (key == OzHardKey.None)
      {
        throw new ArgumentException("A key must be specified.", nameof(key));
      }
      
      Logger.Debug(string.Format("Pressing hard key {0}.", key));
      CallSnmp((n) =>
      {
        // Hard keys use the same key-press object as screen touches, but send the enum's integer
        // value instead of an encoded point.
        return n.Set(_controlPanelKeyPressOid, (int)key);
      });
    }

    public void TypeOnVirtualKeyboard(string text)
    {
      if (text == null)
      {
        throw new ArgumentNullException(nameof(text));
      }
      
      Logger.Debug("Typing '" + text + "' on virtual keyboard.");

      // The layout read here is reused until a character can't be found on it.
      WidgetCollection widgets = GetWidgets();
      IEnumerable<Widget> buttons = widgets.OfType(WidgetType.Button);

      foreach (char c in text)
      {
        // A button matches only if its Text equals the character exactly, so case and symbols must
        // appear as labelled on the current layout.
        Widget button = buttons.FirstOrDefault((n) => { return n.Text == c.ToString(); });

        if (button == null)
        {
          // Not found.  Try pressing shift.
          Widget shift = widgets.Find("Shift");

          if (shift == null)
          {
            throw new DeviceInvalidOperationException("Could not find keyboard.");
          }

          Logger.Trace("Pressing Shift.");
          QuietPress(shift);
          // Waits up to three seconds for the Shift widget's State to differ from the value read
          // before the press, so the next read shows the shifted layout.
          Wait.ForChange(() => { return GetWidgets().Find("Shift").State; }, shift.State, TimeSpan.FromSeconds(3));
          // The refreshed layout stays in use for the rest of the text, and Shift is pressed again
          // only when another character is missing.
          widgets = GetWidgets();
          buttons = widgets.OfType(WidgetType.Button);
          button = buttons.FirstOrDefault((n) => { return n.Text == c.ToString(); });

          if (button == null)
          {
            // A character missing from both layouts stops typing; characters already pressed stay
            // entered.
            throw new ArgumentException(string.Format("Could not enter character '{0}'.", c), nameof(text));
          }
        }

        Logger.Trace(string.Format("Pressing '{0}'.", c));
        QuietPress(button);
      }
    }

    public void TypeOnNumericKeypad(string text)
    {
      if (text == null)
      {
        throw new ArgumentNullException(nameof(text));
      }
      
      Logger.Debug("Typing '" + text + "' on numeric keypad.");

      // The keypad layout is read once and never refreshed during typing.
      WidgetCollection widgets = GetWidgets();
      IEnumerable<Widget> buttons = widgets.OfType(WidgetType.Button);

      foreach (char c in text)
      {
        string buttonText;

        // Maps characters to button labels: ',' presses Pause and either bracket presses PIN, and
        // any other character must match a label exactly. For "12,3" the presses are 1, 2, Pause,
        // 3.
        switch (c)
        {
          case ',':
            buttonText = "Pause";
            break;
          case '[':
          case ']':
            buttonText = "PIN";
            break;
          default:
            buttonText = c.ToString();
            break;
        }

        Widget button = buttons.FirstOrDefault((n) => { return n.Text == buttonText; });

        if (button != null)
        {
          Logger.Trace("Pressing '" + buttonText + "'.");
          QuietPress(button);
        }
        else
        {
          throw new ArgumentException(string.Format("Could not enter character '{0}'.", c), nameof(text));
        }
      }
    }

    public Widget ScrollToItem(string propertyName, string propertyValue)
    {
      if (propertyName == null)
      {
        throw new ArgumentNullException(nameof(propertyName));
      }

      Logger.Debug("Scrolling to widget with " + propertyName + " = '" + propertyValue + "'.");

      WidgetCollection widgets = GetWidgets();
      Widget found = widgets.Find(propertyName, propertyValue);

      // An absent widget (null) or one that is not hidden needs no scrolling. Null is returned as
      // is, so a caller gets null both when nothing matches and when the search gives up.
      if (found == null || found.State != WidgetState.Hidden)
      {
        return found;
      }

      Widget scrollBar;
      Widget up;
      Widget down;

      try
      {
        // SingleOrDefault returns null when there is no scroll bar but throws
        // InvalidOperationException when there are several; the catch turns that into
        // DeviceInvalidOperationException.
        scrollBar = widgets.OfType(WidgetType.ScrollButton).SingleOrDefault();

        if (scrollBar == null)
        {
          Logger.Debug("No scroll bar found.");
          return null;
        }

        // The scroll arrows are the buttons that share the scroll bar's X position and width.
        // Single needs exactly one above the bar (up) and exactly one below it (down).
        IEnumerable<Widget> scrollControls = widgets.OfType(WidgetType.Button).Where((n) => n.Location.X == scrollBar.Location.X && n.Size.Width == scrollBar.Size.Width);

        up = scrollControls.Single((n) => n.Location.Y < scrollBar.Location.Y);
        down = scrollControls.Single((n) => n.Location.Y > scrollBar.Location.Y);
      }
      catch (InvalidOperationException)
      {
        throw new DeviceInvalidOperationException("Could not identify scroll bar controls.");
      }

      // true means scrolling down: the search first goes to the bottom, then turns and goes up to
      // the top.
      bool direction = true;

      // The loop ends only when the item becomes visible, the item disappears, or the top is
      // reached after turning at the bottom.
      while (true)
      {
        Logger.Trace("Scrolling " + (direction ? "down" : "up") + "...");
        QuietPress(direction ? down : up);
        widgets = GetWidgets();
        found = widgets.Find(propertyName, propertyValue);

        if (found == null || found.State != WidgetState.Hidden)
        {
          return found;
        }

        // This lookup is outside the try, so a missing or duplicate scroll bar here surfaces as a
        // plain InvalidOperationException.
        scrollBar = widgets.OfType(WidgetType.ScrollButton).Single();

        // The bottom counts as reached when the bar's lower edge is within 2 pixels of the down
        // button's top. With down at Y = 200 and the bar at Y = 150 with height 49, 199 >= 198
        // turns the search around.
        if (direction && scrollBar.Location.Y + scrollBar.Size.Height >= down.Location.Y - 2)
        {
          Logger.Trace("Reached the bottom.  Turning around...");
          direction = false;
          // continue skips the top check, so the first upward press happens on the next pass.
          continue;
        }

        // The top counts as reached when the bar's upper edge is within 2 pixels of the up
        // button's bottom; by then both directions have been searched without a match.
        if (!direction && scrollBar.Location.Y <= (up.Location.Y + up.Size.Height + 2))
        {
          return null;
        }
      }
    }

    /// <summary>
    /// Makes the same touch as Press(Widget) without its debug log; keystrokes and scroll steps log
    /// their own trace lines.
    /// </summary>
    private void QuietPress(Widget widget)
    {
      PressScreen(CenterOf(widget));
    }

    public bool WaitForScreen(int screenId, TimeSpan waitTime)
    {
      Logger.Debug(string.Format("Waiting for screen {0}.", screenId));
      // Polls ActiveScreenId until it equals screenId or waitTime runs out.
      bool result = Wait.ForEquals(ActiveScreenId, screenId, waitTime);
      return result;
    }

    public Widget WaitForWidget(int id, TimeSpan waitTime)
    {
      Logger.Debug(string.Format("Waiting for widget with id {0}.", id));
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(id); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(IEnumerable<int> ids, TimeSpan waitTime)
    {
      if (ids == null)
      {
        throw new ArgumentNullException(nameof(ids));
      }
      
      Logger.Debug("Waiting for widget with id in (" + string.Join(", ", ids) + ").");
      // ids.ToArray() runs on every poll, so a lazy sequence is enumerated again each time.
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(ids.ToArray()); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(string text, TimeSpan waitTime)
    {
      Logger.Debug("Waiting for widget with text '" + text + "'.");
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(text); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(string text, StringMatch match, TimeSpan waitTime)
    {
      Logger.Debug("Waiting for widget with text matching '" + text + "'.");
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(text, match); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(string propertyName, string propertyValue, TimeSpan waitTime)
    {
      Logger.Debug("Waiting for widget with property " + propertyName + " = '" + propertyValue + "'.");
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(propertyName, propertyValue); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
    {
      Logger.Debug("Waiting for widget with property " + propertyName + " matching '" + propertyValue + "'.");
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(propertyName, propertyValue, match); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(WidgetType type, string text, TimeSpan waitTime)
    {
      Logger.Debug(string.Format("Waiting for {0} widget with text '{1}'.", type, text));
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(type, text); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(WidgetType type, string text, StringMatch match, TimeSpan waitTime)
    {
      Logger.Debug(string.Format("Waiting for {0} widget with text matching '{1}'.", type, text));
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(type, text, match); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(WidgetType type, string propertyName, string propertyValue, TimeSpan waitTime)
    {
      Logger.Debug(string.Format("Waiting for {0} widget with property {1} = '{2}'.", type, propertyName, propertyValue));
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(type, propertyName, propertyValue); }, waitTime);
      return widget;
    }

    public Widget WaitForWidget(WidgetType type, string propertyName, string propertyValue, StringMatch match, TimeSpan waitTime)
    {
      Logger.Debug(string.Format("Waiting for {0} widget with property {1} matching '{2}'.", type, propertyName, propertyValue));
      Widget widget = Wait.ForNotNull(() => { return GetWidgets().Find(type, propertyName, propertyValue, match); }, waitTime);
      return widget;
    }

    public Image ScreenCapture()
    {
      // The stream is disposed when this block exits, so FromStream must finish reading it before
      // it returns.
      using (Stream stream = CallSnmp((n) =>
      {
        return n.Stream(_controlPanelDisplayContentsOid, _controlPanelDisplayContentsCrcOid);
      }))
      {
        return ScreenCaptureImage.FromStream(stream);
      }
    }

    private static Coordinate CenterOf(Widget widget)
    {
      Coordinate location = widget.Location;
      // Integer division rounds the centre down: a widget at (10, 20) sized 31 by 40 is touched at
      // (25, 40).
      Coordinate coordinate = new Coordinate(location.X + (widget.Size.Width / 2), location.Y + (widget.Size.Height / 2));
      return coordinate;
    }

    private T CallSnmp<T>(Func<Snmp, T> action)
    {
      // Runs before the first SNMP access of this instance, including the widget walks and the
      // key-press Sets.
      if (!_protectedObjectsEnabled)
      {
        Logger.Debug("Enabling password-protected objects for device at " + _snmp.Address + ".");
        _snmp.Set(_printEngineTestPasswordOid, _protectedObjectPassword);
        _protectedObjectsEnabled = true;
      }

      T result = action.Invoke(_snmp);
      return result;
    }
  }
}
