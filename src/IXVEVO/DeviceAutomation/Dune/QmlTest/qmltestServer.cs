namespace IXVEVO.DeviceAutomation.Dune.QmlTest
{
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Linq;
    using System.Threading;
    using System.Windows.Forms;

    using Newtonsoft.Json.Linq;
    using IXVEVO.DeviceAutomation.Dune.UDW;
    using System.Collections.Generic;

    /// <summary>
    /// TThis is wrapper for IXVEVO's test application for QML test server
    /// </summary>
    public class QmlTestServer
    {
        #region Private Fields

        /// <summary>
        /// The _mouse delay.
        /// </summary>
        private const int _MOUSE_DELAY = 500;

        /// <summary>
        /// The _key delay.
        /// </summary>
        private const int _KEY_DELAY = 250;

        /// <summary>
        /// The _wait interval.
        /// </summary>
        private const int _WAIT_INTERVAL = 100;

        /// <summary>
        /// The wheel step.
        /// </summary>
        private const int WHEEL_STEP = 120;

        /// <summary>
        /// The wait timeout.
        /// </summary>
        private const int WAIT_TIMEOUT = 7000;

        /// <summary>
        /// The until timeout.
        /// </summary>
        private const int UNTIL_TIMEOUT = 5000;
        
        /// <summary>
        /// The _IP address
        /// </summary>
        private string _ipAddress;

        /// <summary>
        /// The _port.
        /// </summary>
        private int _port;

        /// <summary>
        /// The _udw.
        /// </summary>
        internal dynamic _udw;

        /// <summary>
        /// The _human mode.
        /// </summary>
        private bool _humanMode = false;

        /// <summary>
        /// Gets the default timeout.
        /// </summary>
        public TimeSpan DefaultTimeout { get; private set; }
        #endregion

        #region Constructors and Destructors
        /// <summary>
        /// Initializes a new instance of the <see cref="QmlTestServer"/> class.
        /// </summary>
        /// <param name="addr">
        /// The IP address.
        /// </param>
        /// <param name="port">
        /// The socket id.
        /// </param>
        /// <param name="defaultTimeout">
        /// The default timeout.
        /// </param>
        public QmlTestServer(string addr, int port = 9103, int defaultTimeout = 5)
        {
            this._ipAddress = addr;
            this._port = port;
            this._udw = new DuneUnderware(addr, port, 60);
            this.DefaultTimeout = TimeSpan.FromSeconds(defaultTimeout);
        }
        #endregion
        
        #region Public Methods and Operators

        /// <summary>
        /// Queries the type of the UI.
        /// </summary>
        /// <returns>
        /// type of the UI
        /// </returns>
        public string UIType()
        {
            // The service returns text with trailing line breaks; only CR and LF are removed, so
            // other whitespace in the result is kept.
            string controlPanel = this._udw.mainUiApp.ControlPanel.getExperience();
            controlPanel = controlPanel.Trim(new[] { '\r', '\n' });
            return controlPanel;
        }

        /// <summary>
        /// Send hardkey to device
        /// </summary>
        /// <param name="key">HARDKEY</param>
        /// <returns>
        /// The <see cref="bool"/>.
        /// </returns>
        public bool SendHardKey(HARDKEY key)
        {
            // The key is sent by its Description text, so renaming an enum member is safe but
            // changing its Description changes what the device receives.
            string result = this._udw.mainUiApp.KeyHandler.setKeyPress(key.GetDescription());
            result = result.Trim(new[] { '\r', '\n' });
            // Any reply that contains the character "1" counts as pressed, so a longer reply that
            // happens to contain a 1 also reads as true.
            bool isPressed = result.Contains("1");
            return isPressed;
        }

        /// <summary>
        /// Gets the supported key types
        /// </summary>
        /// <returns>
        /// The supported keys.
        /// </returns>
        public string GetSupportedKeys()
        {
            string result = this._udw.mainUiApp.KeyHandler.getSupportedKeys();
            result = result.Trim(new[] { '\r', '\n' });
            return result;
        } 

        /// <summary>
        /// The request.
        /// </summary>
        /// <param name="endPoint">
        /// The end point.
        /// </param>
        /// <param name="payload">
        /// The payload.
        /// </param>
        /// <returns>
        /// </returns>
        /// <exception cref="InvalidProgramException">
        /// </exception>
        public JObject Request(string endPoint, JObject payload = null)
        {
            // This default is returned only if a case leaves the response unchanged; every case
            // shown assigns it, so it mostly documents the expected JSON shape.
            string response = "{\"status\":\"Failed\" , \"message\":\"Unknown Error\"}";

            switch (endPoint)
            {
                case "mouse":
                    // Newtonsoft indents JObject.ToString() across several lines, and the line
                    // breaks are stripped so the payload goes out as a single line.
                    string message = payload.ToString();
                    message = message.Replace("\r", string.Empty);
                    message = message.Replace("\n", string.Empty);
                    Logger.Debug(message);
                    // The call passes the text wrapped in an extra pair of braces, so the service
                    // receives "{" + "{...}" + "}" rather than the bare object; any change here
                    // has to match what the service parses. A null payload throws here, so mouse,
                    // keyboard and property always need one.
                    response = this._udw.SpiceTestServer.mouseOperation(this._udw.mainUiApp, "{" + message + "}");
                    break;
                case "keyboard":
                    message = payload.ToString();
                    message = message.Replace("\r", string.Empty);
                    message = message.Replace("\n", string.Empty);
                    Logger.Debug(message);
                    response = this._udw.SpiceTestServer.keyboardOperation(this._udw.mainUiApp, "{" + message + "}");
                    break;
                case "property":
                    message = payload.ToString();
                    message = message.Replace("\r", string.Empty);
                    message = message.Replace("\n", string.Empty);
                    Logger.Debug(message);
                    response = this._udw.SpiceTestServer.propertyOperation(this._udw.mainUiApp, "{" + message + "}");
                    break;
                case "settings":
                    // Settings and screenshot take no payload, and their responses are handed to
                    // JObject.Parse as they are.
                    response = this._udw.SpiceTestServer.settingsOperation(this._udw.mainUiApp);
                    break;
                case "screenshot":
                    response = this._udw.SpiceTestServer.screenshotOperation(this._udw.mainUiApp);
                    break;
                case "isOnHomeScreen":
                    response = this._udw.SpiceTestServer.isOnHomeScreen(this._udw.mainUiApp);
                    // This reply is plain text rather than JSON, so it is trimmed and wrapped as
                    // {"message": text}; that way the parse below succeeds and callers read it
                    // from "message".
                    response = response.Trim();  // enhancement of return string conversion to boolean
                    JObject responseOne = new JObject();
                    responseOne.Add("message", response);
                    response = responseOne.ToString();
                    break;
                case "treeHierarchy":
                    // The "top" argument asks for the tree from the root; the text reply is
                    // wrapped under "message" just like isOnHomeScreen.
                    response = this._udw.SpiceTestServer.getObjectTreeHeirarchy(this._udw.mainUiApp, "top");
                    response = response.Trim();  // enhancement of return string conversion to boolean
                    responseOne = new JObject();
                    responseOne.Add("message", response);
                    response = responseOne.ToString();
                    break;
                 default:
                    {
                        // Unknown endpoints do not throw. They return a Failed status object that
                        // still parses below.
                        Logger.Error("Command Not Found : " + endPoint);
                        response = "{\"status\":\"Failed\" , \"message\":\"request is not found\"}";
                        break;
                    }
            }
            try
            {
                // Every endpoint funnels through this parse. Text that is not a JSON object is
                // logged in full and reported as InvalidProgramException, so callers see one
                // exception type for malformed replies.
                JObject jObject = JObject.Parse(response);
                return jObject;
            }
            catch (Exception exception)
            {
                Logger.Error("Invalid json response.");
                Logger.Error(response);
                throw new InvalidProgramException("Invalid json response from QML Test server.");
            }
        }

        /// <summary>
        /// The prop.
        /// </summary>
        /// <param name="operation">
        /// The operation.
        /// </param>
        /// <param name="querySelector">
        /// The ui app.
        /// </param>
        /// <param name="queryIndex">
        /// The query index.
        /// </param>
        /// <param name="property">
        /// The property.
        /// </param>
        /// <param name="value">
        /// The value.
        /// </param>
        /// <returns>
        /// The <see cref="JValue"/>.
        /// </returns>
        public JValue Prop(PROPERTY operation, string querySelector, int queryIndex, string property, string value = null)
        {
            var payload = new JObject();
            payload.Add("operation", operation.GetDescription());
            payload.Add("querySelector", querySelector);
            payload.Add("queryIndex", queryIndex);
            payload.Add("property", property);
            // "value" is sent only for writes. A null value becomes an empty string so the field
            // is always present on a write.
            if (operation.Equals(PROPERTY.WRITE))
            {
                payload.Add("value", value ?? string.Empty);
            }

            JObject response = this.Request("property", payload);
            // Only reads return anything, namely the "value" field of the reply; writes always
            // return null. If the reply has no "value" the cast gives null, and if "value" is an
            // object or array the cast throws.
            return operation.Equals(PROPERTY.READ) ? (JValue)response["value"] : null;
        }

        /// <summary>
        /// The mouse event function
        /// </summary>
        /// <param name="operation">
        /// The operation.
        /// </param>
        /// <param name="querySelector">
        /// The qml element.
        /// </param>
        /// <param name="queryIndex">
        /// The query index.
        /// </param>
        /// <param name="x">
        /// The x-axis.
        /// </param>
        /// <param name="y">
        /// The y-axis.
        /// </param>
        /// <param name="button">
        /// The button.
        /// </param>
        /// <param name="wheelX">
        /// The wheel x.
        /// </param>
        /// <param name="wheelY">
        /// The wheel y.
        /// </param>
        public void Mouse(
            MOUSE operation, 
            string querySelector, 
            int queryIndex, 
            int x, 
            int y, 
            MOUSE_BTN button = MOUSE_BTN.LEFT, 
            int wheelX = 0, 
            int wheelY = 0)
        {
            // Unlike Prop, the queryIndex is added last. Key order does not matter to JSON, but it
            // does show in the debug log.
            var payload = new JObject();
            payload.Add("operation", operation.GetDescription());
            payload.Add("querySelector", querySelector);
            payload.Add("x", x);
            payload.Add("y", y);
            payload.Add("button", button.GetDescription());
            payload.Add("wheelX", wheelX);
            payload.Add("wheelY", wheelY);
            payload.Add("queryIndex", queryIndex);
            JObject response = this.Request("mouse", payload);
            // The pause only happens in human mode, which is false for every instance since
            // nothing shown changes it. It runs after the request returns, so it spaces successive
            // actions apart.
            if (this._humanMode)
            {
                Thread.Sleep(_MOUSE_DELAY);
            }
        }        

        /// <summary>
        /// The keyboard event function
        /// </summary>
        /// <param name="operation">
        /// The operation.
        /// </param>
        /// <param name="querySelector">
        /// The qml element.
        /// </param>
        /// <param name="text">
        /// Key text.
        /// </param>
        public void Keyboard(KEY operation, string querySelector, string text)
        {
            int delay = 0;
            int delayUsec = 0;
            if (this._humanMode)
            {
                // In human mode the per-key delay is sent in microseconds: 250 ms * 1000 = 250000.
                // delayUsec would be the total for the text plus one, for example "abc" gives
                // 250000 * 4 = 1000000, but it is never sent or used.
                delay = _KEY_DELAY * 1000;
                delayUsec = delay * (text.Length + 1);
            }

            var payload = new JObject();
            payload.Add("operation", operation.GetDescription());
            payload.Add("querySelector", querySelector);
            payload.Add("text", text);
            payload.Add("delay", delay);
            // The reply is parsed, so bad JSON still throws, but its status is not checked.
            JObject response = this.Request("keyboard", payload);
        }

        /// <summary>
        /// The item function
        /// </summary>
        /// <param name="querySelector">
        /// The qml element.
        /// </param>
        /// <returns>
        /// The element.
        /// </returns>
        public QmlTestServerItem QueryItem(string querySelector)
        {
            // Index 0 selects the first element that matches the selector.
            var element = this.QueryItem(querySelector, 0);
            return element;
        }

        /// <summary>
        /// The item function
        /// </summary>
        /// <param name="querySelector">
        /// The qml element.
        /// </param>
        /// <param name="queryIndex">
        /// The query index.
        /// </param>
        /// <returns>
        /// The element.
        /// </returns>
        public QmlTestServerItem QueryItem(string querySelector, int queryIndex)
        {
            var element = new QmlTestServerItem(this, querySelector, queryIndex);
            try
            {
                // An element counts as existing only when its objectName reads back as non-null.
                // Any failure during the read is logged and also treated as not found, so callers
                // cannot tell a missing element from a transport error.
                if (element.GetProperty("objectName") == null)
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                Logger.Error("Query Item error", ex);
                return null;
            }
            return element;
        }

        /// <summary>
        /// The items function
        /// </summary>
        /// <param name="querySelector">
        /// The qml element.
        /// </param>
        /// <returns>
        /// List of qml element.
        /// </returns>
        public List<QmlTestServerItem> QueryItems(string querySelector)
        {
            // Indexes are probed from 0 upward until the first gap. Matches after a missing index
            // are never collected, and each element costs one round trip.
            List<QmlTestServerItem> items = new List<QmlTestServerItem>();
            int i = 0;
            QmlTestServerItem item = null;
            // The loop stops when QueryItem returns null, which includes errors, so a transient
            // error ends the list early instead of throwing.
            while ((item = this.QueryItem(querySelector, i)) != null)
            {
                items.Add(item);
                i++;
            }
            return items;
        }

        /// <summary>
        /// The wait for.
        /// </summary>
        /// <param name="querySelector">
        /// The query key.
        /// </param>
        /// <param name="timeOut">
        /// The time out.
        /// </param>
        /// <returns>
        /// The <see cref="QmlTestServerItem"/>.
        /// </returns>
        public QmlTestServerItem WaitFor(string querySelector, int timeOut = WAIT_TIMEOUT)
        {
            // Only the first match (index 0) is polled. The same item object is re-read on each
            // pass, so an element that appears later is picked up.
            var element = new QmlTestServerItem(this, querySelector, 0);
            DateTime now = DateTime.Now;
            DateTime endTime = now.AddMilliseconds(timeOut);
            // Because this is a do/while, at least one probe runs even when timeOut is zero or
            // negative.
            do
            {
                try
                {
                    // If the ui element is Appeared
                    if (element.GetProperty("objectName") != null)
                    {
                        // An element that exists but is hidden or disabled keeps the loop polling.
                        // Values are compared as case-insensitive "true" so that both True and
                        // true match.
                        string enabled = element.GetProperty("enabled").ToString();
                        string visible = element.GetProperty("visible").ToString();
                        if (visible.Equals("true", StringComparison.InvariantCultureIgnoreCase)
                            && enabled.Equals("true", StringComparison.InvariantCultureIgnoreCase))
                        {
                            return element;
                        }
                    }

                    // The sleep sits inside the try block, so when an exception is thrown the next
                    // attempt starts at once with no 100 ms pause. Errors are only logged at debug
                    // level until the deadline passes.
                    Thread.Sleep(_WAIT_INTERVAL);
                }
                catch (Exception ex)
                {
                    Logger.Debug("waitFor threw an error::"+ex.Message);
                }
            }
            while (DateTime.Now < endTime);

            return null;
        }

        /// <summary>
        /// Overload for wait For
        /// </summary>
        /// <param name="querySelector">
        /// The qmlelemenent
        /// </param>
        /// <param name="timeOut">
        /// timeout
        /// </param>
        /// <returns>
        /// Item if found or null
        /// </returns>
        public QmlTestServerItem WaitFor(string querySelector, TimeSpan timeOut)
        {
            // Convert.ToInt32 rounds the milliseconds and throws OverflowException for spans
            // longer than about 24.8 days.
            int timeout = Convert.ToInt32(timeOut.TotalMilliseconds);
            var element = this.WaitFor(querySelector, timeout);
            return element;

        }

        /// <summary>
        /// The wait until.
        /// </summary>
        /// <param name="function">
        /// The function.
        /// </param>
        /// <param name="argument">
        /// The argument
        /// </param>
        /// <param name="condition">
        /// The condition to fulfilled
        /// </param>
        /// <param name="timeOut">
        /// The timeout 
        /// </param>
        /// <returns>
        /// return true till timeout
        /// </returns>
        public void WaitUntil(Func<string, object> function, string argument, object condition, int timeOut = WAIT_TIMEOUT)
        {
            DateTime now = DateTime.Now;
            DateTime endTime = now.AddMilliseconds(timeOut);
            while (true)
            {
                // return code in c# can not be renamed so using logic check here
                if (DateTime.Now > endTime)
                {
                    Logger.Warn("Condition does not fulfilled within timeout");
                    throw new TimeoutException("Condition does not fulfilled within timeout");
                }

                object result = function(argument);
                Logger.Debug(string.Format("result is {0}", result));
                // The result's ToString() is compared with the condition's ToString(), so a string,
                // bool or int condition can match. A null result throws NullReferenceException,
                // which this loop does not catch.
                if (condition != null && result.ToString().Equals(condition.ToString()))
                {
                    break;
                }

                // The polling interval reuses the mouse delay, 500 ms, not the 100 ms wait
                // interval.
                Thread.Sleep(_MOUSE_DELAY);
            }
        }

        /// <summary>
        /// The get screenshot.
        /// </summary>
        /// <returns>
        /// The <see cref="byte[]"/>.
        /// </returns>
        public byte[] GetScreenshot()
        {
            var result = this.Request("screenshot");

            // The first attempt is decoded only when status is exactly "Success". A missing
            // "status" field throws NullReferenceException here rather than falling through to the
            // retry.
            if (result["status"].ToString().Equals("Success"))
            {
                return Convert.FromBase64String(result["message"].ToString());
            }

            //Some times TFS2015 lab device's getscreenshot() might fail, retry again.
            result = this.Request("screenshot");
            try
            {
                return Convert.FromBase64String(result["message"].ToString());
            }
            catch (Exception e)
            {
                Logger.Error("Screenshot faild. Result ::");
                Logger.Error(result.ToString());
                throw new InvalidOperationException("Screen shot failed.", e);
            }
        }

        /// <summary>
        /// Queries the type of the UI.
        /// </summary>
        /// <returns>
        /// theme of the UI
        /// </returns>
        public string UITheme()
        {
            string applicationEngine = this._udw.mainUiApp.ApplicationEngine.getTheme();
            applicationEngine = applicationEngine.Trim(new[] { '\r', '\n' });
            return applicationEngine;
        }

        /// <summary>
        /// Get device Settings
        /// </summary>
        /// <returns>
        /// The <see cref="T:Newtonsoft.Json.Linq.JObject" />.
        /// </returns>
        /// <exception cref="T:IXVEVO.DeviceAutomation.DeviceInvalidOperationException">
        /// </exception>
        public JObject settings()
        {
            var result = this.Request("settings");
            // This conversion only checks that the reply maps to a dictionary; the original
            // JObject is what gets returned.
            var settings = result.ToObject<Dictionary<string, object>>();
            if (settings == null)
            {
                throw new DeviceInvalidOperationException("Unexpected settings content");
            }

            return result;
        }

        /// <summary>
        /// check if neptune HomeScreenui Test-App-Server method return true
        /// </summary>
        /// <returns>n neptune it is now backed for 8p no need to disable cosystem native after 8p</returns>
        public bool IsOnHomescreenStatus()
        {
            var result = new JObject();
            try
            {
                result = Request("isOnHomeScreen");
                // Qml cci data protocal some bugs can't retuan boolean,can return string "1" or "0" not correct
                var showHomescreen = Convert.ToBoolean(Convert.ToInt32((result["message"].ToString())));
                return showHomescreen;
            }
            catch (Exception ex)
            {
                Logger.Error("isOnHomeScreen request failed::" + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Gets the Tree hirarchy of loaded QMLs
        /// </summary>
        /// <returns></returns>
        public string GetTreeHierarchy()
        {
            var result = new JObject();
            try
            {
                result = Request("treeHierarchy");
                // Errors come back as null rather than an exception. A Failed reply with no
                // "message" field also ends up here and returns null.
                string treeOut = result["message"].ToString();
                return treeOut;
            }
            catch (Exception ex)
            {
                Logger.Error("GetTreeHierarchy request failed::" + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// The HARDKEY.
        /// </summary>
        public enum HARDKEY
        {
            /// <summary>
            /// The HELP.
            /// </summary>
            [Description("HELP")]
            HELP = 0, 

            /// <summary>
            /// The BACK.
            /// </summary>
            [Description("BACK")]
            BACK = 1,

            /// <summary>
            /// The CANCEL.
            /// </summary>
            [Description("CANCEL")]
            CANCEL = 2,

            /// <summary>
            /// The HOME.
            /// </summary>
            [Description("HOME")]
            HOME = 3,
        }
        /// <summary>
        /// The mouse.
        /// </summary>
        public enum MOUSE
        {
            /// <summary>
            /// The click.
            /// </summary>
            [Description("Click")]
            CLICK, 

            /// <summary>
            /// The press.
            /// </summary>
            [Description("Press")]
            PRESS, 

            /// <summary>
            /// The release.
            /// </summary>
            [Description("Release")]
            RELEASE, 

            /// <summary>
            /// The dbl_click.
            /// </summary>
            [Description("DblClick")]
            DBL_CLICK, 

            /// <summary>
            /// The wheel.
            /// </summary>
            [Description("Wheel")]
            WHEEL
        }

        /// <summary>
        /// The mouse button event
        /// </summary>
        public enum MOUSE_BTN
        {
            /// <summary>
            /// The left.
            /// </summary>
            [Description("left")]
            LEFT, 

            /// <summary>
            /// The right.
            /// </summary>
            [Description("right")]
            RIGHT, 

            /// <summary>
            /// The middle.
            /// </summary>
            [Description("middle")]
            MIDDLE
        }

        /// <summary>
        /// The keyboard event.
        /// </summary>
        public enum KEY
        {
            /// <summary>
            /// The click.
            /// </summary>
            [Description("Click")]
            CLICK,

            /// <summary>
            /// The press.
            /// </summary>
            [Description("Press")]
            PRESS,

            /// <summary>
            /// The release.
            /// </summary>
            [Description("Release")]
            RELEASE
        }

        /// <summary>
        /// The property.
        /// </summary>
        public enum PROPERTY
        {
            /// <summary>
            /// The read.
            /// </summary>
            [Description("Read")]
            READ, 

            /// <summary>
            /// The write.
            /// </summary>
            [Description("Write")]
            WRITE
        }
        #endregion

    }
}
