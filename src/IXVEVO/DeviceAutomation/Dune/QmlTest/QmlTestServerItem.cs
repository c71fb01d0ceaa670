/*
 * Wraps one UI element, named by a query selector plus an index among its matches, and forwards
 * mouse, keyboard and property requests for it to a shared QmlTestServer. Each call passes the
 * stored selector, so the server resolves the element again on every action. When the UI type is
 * PROSELECT and the theme is HYBRIDTHEME, clicks, wheel moves and keypad calls become named key
 * presses sent through a dynamically typed key handler instead of pointer events. Property reads
 * return raw objects, and the focus and visibility checks compare their string form with "True".
 */
namespace IXVEVO.DeviceAutomation.Dune.QmlTest
{
    public class QmlTestServerItem
    {
        private QmlTestServer _server;
        private string _querySelector;
        /// <summary>
        /// Chooses which match of the selector is targeted by mouse and property calls; the
        /// constructor defaults it to 0, the first match.
        /// </summary>
        private int _queryIndex;

        public QmlTestServerItem(QmlTestServer server, string querySelector, int queryIndex = 0)
        {
            _server = server;
            _querySelector = querySelector;
            _queryIndex = queryIndex;
        }

        public void MousePress(int x = 0, int y = 0, QmlTestServer.MOUSE_BTN button = QmlTestServer.MOUSE_BTN.LEFT)
        {
            _server.Mouse(QmlTestServer.MOUSE.PRESS, _querySelector, _queryIndex, x, y, button, 0, 0);
        }

        public void MouseRelease(int x = 0, int y = 0, QmlTestServer.MOUSE_BTN button = QmlTestServer.MOUSE_BTN.LEFT)
        {
            _server.Mouse(QmlTestServer.MOUSE.RELEASE, _querySelector, _queryIndex, x, y, button, 0, 0);
        }

        public void MouseDblClick(int x = 0, int y = 0, QmlTestServer.MOUSE_BTN button = QmlTestServer.MOUSE_BTN.LEFT)
        {
            _server.Mouse(QmlTestServer.MOUSE.DBL_CLICK, _querySelector, _queryIndex, x, y, button, 0, 0);
        }

        /// <summary>
        /// The default y here is 5, while the other mouse methods default to 0.
        /// </summary>
        public void MouseClick(int x = 0, int y = 5, QmlTestServer.MOUSE_BTN button = QmlTestServer.MOUSE_BTN.LEFT, int wheelX = 0, int wheelY = 0)
        {
            // Both sides are compared in upper case, so a UI type of "ProSelect" or "proselect"
            // also matches.
            if (_server.UIType().ToUpperInvariant() == "PROSELECT")
            {
                button = QmlTestServer.MOUSE_BTN.MIDDLE;
            }

            // The MIDDLE button set above only reaches the server in the else branch, that is,
            // PROSELECT with a theme other than HYBRIDTHEME. Under HYBRIDTHEME, the selector,
            // index, coordinates and wheel values are not passed at all; only an ENTER key press
            // is sent.
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("ENTER");
            }
            else
            {
                _server.Mouse(QmlTestServer.MOUSE.CLICK, _querySelector, _queryIndex, x, y, button, wheelX, wheelY);
            }
        }

        public void MouseWheel(int wheelX, int wheelY, int x = 0, int y = 0, 
                               QmlTestServer.MOUSE_BTN button = QmlTestServer.MOUSE_BTN.LEFT)
        {
            // In hybrid mode only wheelX picks the key: 0 sends UP, and any other value, negative
            // included, sends DOWN. wheelY is ignored, so MouseWheel(0, -120) sends UP and
            // MouseWheel(-1, 0) sends DOWN.
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                var key = "DOWN";
                if(wheelX == 0)
                {
                    key = "UP";
                }
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress(key);
            }
            else
            {
                _server.Mouse(QmlTestServer.MOUSE.WHEEL, _querySelector, _queryIndex, x, y, button, wheelX, wheelY);
            }
        }
  
        /// <summary>
        /// Keyboard calls pass the selector but not _queryIndex, so which match receives the keys
        /// is left to the server.
        /// </summary>
        public void KeyPress(string text)
        {
            _server.Keyboard(QmlTestServer.KEY.PRESS, _querySelector, text);
        }

        public void KeyRelease(string text)
        {
            _server.Keyboard(QmlTestServer.KEY.RELEASE, _querySelector, text);
        }

        public void KeyClick(string text)
        {
            _server.Keyboard(QmlTestServer.KEY.CLICK, _querySelector, text);
        }

        public bool IsActiveFocus()
        {
            bool ret;
            // A null property becomes an empty string and so false. The comparison is
            // case-sensitive, so a value of "true" also gives false.
            string item = GetProperty("activeFocus")?.ToString() ?? string.Empty;
            if (item.Equals("True"))
                ret = true;
            else
                ret = false;

            return ret;
        }

        public bool IsVisible()
        {
            bool ret;
            // Same rule as IsActiveFocus: only the exact string "True" counts as visible.
            string item = GetProperty("visible")?.ToString() ?? string.Empty;
            if (item.Equals("True"))
                ret = true;
            else
                ret = false;

            return ret;
        }

        public object GetProperty(string name)
        {
            // Reads pass null as the value, and the server's result is returned unchanged,
            // possibly null.
            return _server.Prop(QmlTestServer.PROPERTY.READ, _querySelector, _queryIndex, name, null);
        }

        public void SetProperty(string name, string value)
        {
            // The value is always sent as a string, whatever type the property has.
            _server.Prop(QmlTestServer.PROPERTY.WRITE, _querySelector, _queryIndex, name, value);
        }

        /* Keypad*/
        public void keypadUp()
        {
            // Every keypad method does nothing unless the UI is PROSELECT with HYBRIDTHEME. None
            // of them falls back to the server's keyboard or mouse calls, and none uses the
            // selector, so they act on the UI as a whole.
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("UP");
            }
        }

        public void keypadDown()
        {
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("DOWN");
            }
        }

        public void keypadLeft()
        {
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("LEFT");
            }
        }

        public void keypadRight()
        {
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("RIGHT");
            }
        }

        public void keypadBack()
        {
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("BACK");
            }
        }

        public void keypadHome()
        {
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("HOME");
            }
        }

        public void keypadCancel()
        {
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("CANCEL");
            }
        }

        public void keypadEnter()
        {
            // Sends the same key that MouseClick sends in hybrid mode.
            if (_server.UIType().ToUpperInvariant() == "PROSELECT" && _server.UITheme().ToUpperInvariant() == "HYBRIDTHEME")
            {
                dynamic behavior = _server._udw.mainUiApp.KeyHandler;
                behavior.setKeyPress("ENTER");
            }
        }
    }
}
