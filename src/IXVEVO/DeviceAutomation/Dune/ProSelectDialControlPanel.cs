namespace IXVEVO.DeviceAutomation.Dune
{
    using IXVEVO.DeviceAutomation.Dune.QmlTest;

    /// <summary>
    /// This calss emulates the Prosolect dial control panel
    /// </summary>
    public class ProSelectDialControlPanel : QmlTest.QmlTestServer, IDuneControlPanel
    {
        /// <summary>
        /// Time out value in seconds for the Click and Dial methods
        /// </summary>
        private int _maxTimeout = 30;

        /// <summary>
        /// Initializes an instance of the <see cref="ProSelectDialControlPanel" /> class
        /// </summary>
        /// <param name="address">Server address</param>
        /// <param name="port">Server port</param>
        public ProSelectDialControlPanel(string address, int port)
            : base(address, port, 5)
        {
        }
        /// <summary>
        /// Returns the current screen contents
        /// </summary>
        /// <returns></returns>
        public System.Drawing.Image ScreenCapture()
        {
            var imageData = GetScreenshot();
            System.Drawing.Image Frame = ScreenCaptureImage.FromBytes(imageData);
            return Frame;
        }
        /// <summary>
        /// Not supported on this class of control panel
        /// </summary>
        public void PressScreen(Coordinate coordinate)
        {
            throw new System.NotSupportedException("Press screen is not supported in this type of UI");
        }
        /// <summary>
        /// Emulates a click on the dial(enter)
        /// </summary>
        public void DialClick()
        {
            // Every dial action targets the #CurrentAppText item; the middle button stands for the
            // dial press.
            Mouse(MOUSE.CLICK, "#CurrentAppText", 0, 0, 0, MOUSE_BTN.MIDDLE, 0, 0);
        }
        /// <summary>
        /// Emulates a long press on the dial (right-click)
        /// </summary>
        public void DialLongPress()
        {
            Mouse(MOUSE.PRESS, "#CurrentAppText", 0, 0, 0, MOUSE_BTN.MIDDLE, 0, 0);
        }
        /// <summary>
        /// Emulates a dial moving to the right
        /// </summary>
        public void DialRight()
        {
            // The wheel direction comes only from the last two arguments: 180,180 turns right and
            // 0,0 turns left, with the button left unchanged.
            Mouse(MOUSE.WHEEL, "#CurrentAppText", 0, 0, 0, MOUSE_BTN.LEFT, 180, 180);
        }
        /// <summary>
        /// Emulate the dial moving to the left
        /// </summary>
        public void DialLeft()
        {
            Mouse(MOUSE.WHEEL, "#CurrentAppText", 0, 0, 0, MOUSE_BTN.LEFT, 0, 0);
        }
        /// <summary>
        /// Gets the currently selected menu
        /// </summary>
        /// <returns>Name of the menu</returns>
        public string GetCurrentSelectedMenu()
        {
            string query = "#CurrentAppText";
            // Any screen other than home is handled as a list with a focused SpiceButton, not just
            // the long press menu.
            bool IsLongPress = IsLongPressMenu() || !IsHomeScreen();

            if (IsLongPress)
            {
                query = "SpiceButton[activeFocus=true]";
                // Uses the focused button's objectName to build a selector for its SpiceText
                // child, e.g. name "Copy" gives "#Copy SpiceText".
                QmlTestServerItem item2 = WaitFor(query);
                string name = item2.GetProperty("objectName").ToString();
                query = "#" + name + " SpiceText";
            }

            string selectedMenu;

            QmlTestServerItem item1 = WaitFor(query);
            // If no text item is found, the focused button's objectName is returned instead of its
            // displayed text.
            if (item1 == null)
            {
                query = "SpiceButton[activeFocus=true]";
                QmlTestServerItem item3 = WaitFor(query);
                selectedMenu = item3.GetProperty("objectName").ToString();
            }
            else
            {
                selectedMenu = item1.GetProperty("text").ToString();
            }

            return selectedMenu;
        }
        /// <summary>
        /// Navigates the control panel to the home screen
        /// </summary>
        /// <returns>True if successful</returns>
        public bool GoToHomeScreen()
        {
            // A long press menu that is already open is closed first, so the home check below
            // starts from a known screen.
            if (IsLongPressMenu())
            {
                // Close the menu from the long press menu
                QmlTestServerItem item = WaitFor("#LongPressLayout");
                var startTime = System.DateTime.Now;
                var endTime = startTime.AddSeconds(_maxTimeout);

                // Polls once per second and stops after _maxTimeout seconds (30 by default),
                // turning the wheel left until Close has focus; the turn is issued only after a
                // failed check, so an already focused button is not passed.
                while (true)
                {
                    QmlTestServerItem closeButton = QueryItem("#CloseButton");
                    bool isHome = closeButton.IsActiveFocus();
                    if (isHome)
                    {
                        break;
                    }

                    // The deadline is checked before each turn, so one more turn and sleep can
                    // happen after it has passed.
                    if (System.DateTime.Now > endTime)
                    {
                        Logger.Error("Close button is not focused");
                        return false;
                    }

                    item.MouseWheel(0, 0, 0, 0, MOUSE_BTN.LEFT);
                    System.Threading.Thread.Sleep(1000);
                }

                QmlTestServerItem item3 = WaitFor("#CloseButton SpiceText");
                // Clicks 5 pixels down inside the button text rather than at its origin.
                item3.MouseClick(0, 5, MOUSE_BTN.LEFT, 0, 0);
            }

            // Waits up to 3000 for the home screen. IsHomeScreen documents its timeout as seconds,
            // so check the unit WaitUntil uses before changing this.
            if (!IsHomeScreen(3000))
            {
                Logger.Trace("Navigating to Home Screen");

                // Open the Long Press Menu
                QmlTestServerItem item2 = QueryItem("#CurrentAppText");
                // A middle-button press on the app text opens the long press menu, the same action
                // as DialLongPress.
                item2.MousePress(0, 0, MOUSE_BTN.MIDDLE);
                QmlTestServerItem longPressMenu = WaitFor("#LongPressLayout");

                Logger.Trace("At Long Press Menu");

                // Click on the home button
                System.Threading.Thread.Sleep(1000);

                var startTime = System.DateTime.Now;
                var endTime = startTime.AddSeconds(_maxTimeout);

                while (true)
                {
                    QmlTestServerItem homeButton = QueryItem("#HomeButton");
                    bool isHome = homeButton.IsActiveFocus();
                    if (isHome)
                    {
                        break;
                    }

                    if (System.DateTime.Now > endTime)
                    {
                        Logger.Error("Home button is not focused");
                        return false;
                    }

                    // Turns right, the opposite direction from the Close button loop, until Home
                    // has focus.
                    longPressMenu.MouseWheel(180, 180, 0, 0, MOUSE_BTN.LEFT);
                    System.Threading.Thread.Sleep(1000);
                }

                QmlTestServerItem item3 = WaitFor("#HomeButton SpiceText");
                item3.MouseClick(0, 5, MOUSE_BTN.LEFT, 0, 0);

                Logger.Debug("Homebutton clicked");
                // Confirms the click worked, allowing up to 2000 for the home screen to take
                // focus.
                return IsHomeScreen(2000);
            }

            return true;
        }

        /// <summary>
        /// Determines whether the current screen is the home screen.
        /// </summary>
        /// <returns>True if successful</returns>
        public bool IsHomeScreen()
        {
            return IsHomeScreen(0);
        }

        /// <summary>
        /// Determines whether the current screen is the home screen.
        /// </summary>
        /// <param name="timeout">Time out in seconds</param>
        /// <returns>True if successful</returns>
        public bool IsHomeScreen(int timeout)
        {
            // WaitUntil polls GetProperty on this item; the home screen counts only when
            // activeFocus reads exactly "True".
            QmlTestServerItem item = QueryItem("#HomeScreenView");

            try
            {
                // Wait for home screen component to become visible or until the timeout expires
                WaitUntil(item.GetProperty, "activeFocus", "True", timeout);
            }
            catch (System.TimeoutException)
            {
                // Only a timeout means "not home"; any other exception from the wait is passed on
                // to the caller.
                return false;
            }

            return true;
        }
        /// <summary>
        /// Determines whether the current screen is the long press menu.
        /// </summary>
        /// <returns>True if successful</returns>
        public bool IsLongPressMenu()
        {
            try
            {
                var item = QueryItem("#LongPressLayout");
                // A null result and an exception from the query both mean the menu is not open.
                if (item != null)
                {
                    Logger.Trace("At the Long Press Menu");
                    return true;
                }
                else
                {
                    Logger.Trace("Not in the Long Press Menu");
                    return false;
                }
            }
            catch(System.Exception)
            {
                Logger.Trace("Not in the Long Press Menu");
                return false;
            }
        }
        /// <summary>
        /// Emulate the legacy keypadRight action
        /// </summary>
        public void keypadRight()
        {
            // Keypad actions use a new item with an empty selector, created fresh on each call.
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadRight();
        }
        /// <summary>
        /// Emulate the legacy keypadLeft action
        /// </summary>
        public void keypadLeft()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadLeft();
        }
        /// <summary>
        /// Emulate the legacy keypadHome action
        /// </summary>
        public void keypadHome()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadHome();
        }
        /// <summary>
        /// Emulate the legacy keypadBack action
        /// </summary>
        public void keypadBack()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadBack();
        }
        /// <summary>
        /// Emulate the legacy keypadUp action
        /// </summary>
        public void keypadUp()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadUp();
        }
        /// <summary>
        /// Emulate the legacy keypadDown action
        /// </summary>
        public void keypadDown()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadDown();
        }
        /// <summary>
        /// Emulate the legacy keypadCancel action
        /// </summary>
        public void keypadCancel()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadCancel();
        }
        /// <summary>
        /// Emulate the legacy keypadEnter action
        /// </summary>
        public void keypadEnter()
        {
            var item = new QmlTestServerItem(this, "");
            if (item != null)
                item.keypadEnter();
        }
    }
}
