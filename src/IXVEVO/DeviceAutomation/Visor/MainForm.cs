/*
 * Shows a remote device's screen image and forwards clicks, drags, typed characters and special
 * keys to it through a RemoteController. Every device call is chained onto the single _queue task
 * with ContinueWith, so calls run one after another off the UI thread. Results come back through
 * OnUI, which runs them at once on the UI thread or posts them with BeginInvoke. Connect,
 * Connected and Disconnect swap _device and _controller. While connected, a one-second timer
 * queues a screen capture unless one is already pending. Logger warnings and errors appear in the
 * status line until the form closes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using IXVEVO.DeviceAutomation.Tooling;
using IXVEVO.DeviceAutomation.Visor.Properties;

namespace IXVEVO.DeviceAutomation.Visor
{
    /// <summary>
    /// Shows a device's control panel and passes taps, swipes, text and keys to it. Every device
    /// call runs in order on one background queue, so the form stays usable while a device is slow.
    /// </summary>
    internal sealed class MainForm : Form
    {
        /// <summary>
        /// Each key here gets its own button. Connect asks the controller which of them it
        /// supports, and EnableDeviceControls enables each button from that answer.
        /// </summary>
        private static readonly SpecialKey[] _buttonKeys = { SpecialKey.Home, SpecialKey.Back, SpecialKey.Help, SpecialKey.Cancel };

        private readonly TextBox _addressBox = new TextBox { Width = 140 };
        private readonly TextBox _passwordBox = new TextBox { Width = 100, UseSystemPasswordChar = true };
        private readonly Button _connectButton = new Button { Text = "Connect", AutoSize = true };
        private readonly PictureBox _screen = new PictureBox { Dock = DockStyle.Fill, SizeMode = PictureBoxSizeMode.Zoom, BackColor = Color.Black };
        private readonly TextBox _keyboardBox = new TextBox { Width = 160 };
        private readonly Dictionary<SpecialKey, Button> _keyButtons;
        private readonly Button _wakeButton = new Button { Text = "Wake", AutoSize = true };
        private readonly Button _rebootButton = new Button { Text = "Reboot", AutoSize = true };
        private readonly Button _propertiesButton = new Button { Text = "Properties", AutoSize = true };
        private readonly ToolStripStatusLabel _stateLabel = new ToolStripStatusLabel();
        private readonly ToolStripStatusLabel _statusLabel = new ToolStripStatusLabel { Spring = true, TextAlign = ContentAlignment.MiddleLeft };
        /// <summary>
        /// A Windows Forms timer, so Tick runs on the UI thread.
        /// </summary>
        private readonly System.Windows.Forms.Timer _pollTimer = new System.Windows.Forms.Timer { Interval = 1000 };

        /// <summary>
        /// Set while field initializers run, i.e. on the thread constructing the form. OnUI
        /// compares against it.
        /// </summary>
        private readonly Thread _uiThread = Thread.CurrentThread;
        /// <summary>
        /// Tail of the call chain. Each call becomes a continuation of the previous tail and runs
        /// whatever that tail's outcome. Starting completed lets the first call run at once.
        /// </summary>
        private Task _queue = Task.CompletedTask;
        private IDevice _device;
        /// <summary>
        /// Null means not connected; the Connect button and every Enqueue check it.
        /// </summary>
        private RemoteController _controller;
        /// <summary>
        /// Set on the UI thread before a capture is queued and cleared on the queue thread when it
        /// ends.
        /// </summary>
        private bool _capturePending;
        private Point _mouseDownAt;

        public MainForm()
        {
            Text = "Panel Viewer";
            ClientSize = new System.Drawing.Size(820, 600);

            _keyButtons = _buttonKeys.ToDictionary(k => k, k => new Button { Text = k.ToString(), AutoSize = true });
            var top = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            top.Controls.AddRange(new Control[]
            {
                new Label { Text = "Address", AutoSize = true, Anchor = AnchorStyles.Left }, _addressBox,
                new Label { Text = "Admin password", AutoSize = true, Anchor = AnchorStyles.Left }, _passwordBox,
                _connectButton
            });
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };
            bottom.Controls.Add(new Label { Text = "Keyboard", AutoSize = true, Anchor = AnchorStyles.Left });
            bottom.Controls.Add(_keyboardBox);
            bottom.Controls.AddRange(_keyButtons.Values.ToArray());
            bottom.Controls.AddRange(new Control[] { _wakeButton, _rebootButton, _propertiesButton });
            var eulaButton = new Button { Text = "License", AutoSize = true };
            bottom.Controls.Add(eulaButton);
            var status = new StatusStrip();
            status.Items.AddRange(new ToolStripItem[] { _stateLabel, _statusLabel });
            // Docking is applied from the end of the collection back. So status, top and bottom
            // take their edges before _screen, added first, fills the rest.
            Controls.AddRange(new Control[] { _screen, bottom, top, status });

            // Connect disables this button until Connected runs, so a second connect cannot start
            // meanwhile.
            _connectButton.Click += (s, e) => { if (_controller == null) Connect(); else Disconnect(); };
            _screen.MouseDown += (s, e) => _mouseDownAt = e.Location;
            _screen.MouseUp += Screen_MouseUp;
            // Keys that GetSpecialKey maps are marked as input keys. That way arrows, Tab and
            // Enter reach KeyDown instead of moving focus.
            _keyboardBox.PreviewKeyDown += (s, e) => e.IsInputKey = e.KeyCode.GetSpecialKey() != SpecialKey.None;
            _keyboardBox.KeyDown += KeyboardBox_KeyDown;
            _keyboardBox.KeyPress += KeyboardBox_KeyPress;
            foreach (var pair in _keyButtons)
            {
                pair.Value.Click += (s, e) => Enqueue(pair.Key.ToString(), c => c.Press(pair.Key));
            }
            _wakeButton.Click += (s, e) => Enqueue("Wake", c => c.WakeDevice());
            _rebootButton.Click += RebootButton_Click;
            _propertiesButton.Click += PropertiesButton_Click;
            eulaButton.Click += (s, e) => MessageBox.Show(this, Resources.Eula, "License");
            _pollTimer.Tick += PollTimer_Tick;
            Logger.OnWarn += Logger_OnWarn;
            Logger.OnError += Logger_OnError;
            // Unhooks the static Logger events so they stop updating a closed form. Disconnect
            // then queues disposal of the device.
            FormClosed += (s, e) =>
            {
                Logger.OnWarn -= Logger_OnWarn;
                Logger.OnError -= Logger_OnError;
                Disconnect();
            };

            SetState(ConnectionState.Disconnected);
            EnableDeviceControls(null, null);
        }

        public MainForm(string address, string adminPassword) : this()
        {
            _addressBox.Text = address;
            _passwordBox.Text = adminPassword;
            // Connecting on Shown ensures the window handle exists. Without it, OnUI would drop
            // the posted result.
            Shown += (s, e) => Connect();
        }

        private void Connect()
        {
            string address = _addressBox.Text.Trim();
            string adminPassword = _passwordBox.Text;
            SetState(ConnectionState.Connecting);
            SetStatus(StatusIcon.Info, "Connecting to " + address + "...");
            _connectButton.Enabled = false;
            // Runs on the queue, so it waits for any disposal an earlier Disconnect queued.
            _queue = _queue.ContinueWith(t =>
            {
                IDevice device = null;
                try
                {
                    device = DeviceFactory.Create(address, adminPassword);
                    RemoteController controller = RemoteControllerFactory.Create(device);
                    // No controller for this device: the device is disposed and the form returns
                    // to the disconnected state.
                    if (controller == null)
                    {
                        (device as IDisposable)?.Dispose();
                        OnUI(() => Connected(null, null, null, StatusIcon.Error, device.GetType().Name + " at " + address + " is not supported."));
                        return;
                    }
                    // Button support is asked here on the queue thread and handed to Connected
                    // with the result.
                    Dictionary<SpecialKey, bool> supported = _buttonKeys.ToDictionary(k => k, controller.IsSupported);
                    OnUI(() => Connected(device, controller, supported, StatusIcon.Ok, "Connected to " + device.GetType().Name + " at " + address + "."));
                }
                catch (Exception ex)
                {
                    (device as IDisposable)?.Dispose();
                    OnUI(() => Connected(null, null, null, StatusIcon.Error, ex.Message));
                }
            }, TaskScheduler.Default);
        }

        /// <summary>
        /// Runs on the UI thread. A null controller means the attempt failed and resets the form to
        /// disconnected.
        /// </summary>
        private void Connected(IDevice device, RemoteController controller, Dictionary<SpecialKey, bool> supported, StatusIcon icon, string message)
        {
            _device = device;
            _controller = controller;
            _connectButton.Enabled = true;
            _connectButton.Text = controller == null ? "Connect" : "Disconnect";
            SetState(controller == null ? ConnectionState.Disconnected : ConnectionState.Connected);
            SetStatus(icon, message);
            EnableDeviceControls(controller, supported);
            if (controller != null)
            {
                _pollTimer.Start();
                // Takes the first capture now rather than after a full interval.
                PollTimer_Tick(this, EventArgs.Empty);
            }
        }

        private void Disconnect()
        {
            // The fields are cleared first so later clicks, keys and ticks see no controller and
            // queue nothing. Calls already queued keep their own controller reference and still
            // run before the disposal queued below.
            _pollTimer.Stop();
            IDevice device = _device;
            _device = null;
            _controller = null;
            EnableDeviceControls(null, null);
            if (device == null)
            {
                return;
            }
            SetState(ConnectionState.Disconnecting);
            _queue = _queue.ContinueWith(t =>
            {
                (device as IDisposable)?.Dispose();
                OnUI(() =>
                {
                    _connectButton.Text = "Connect";
                    _screen.Image = null;
                    SetState(ConnectionState.Disconnected);
                    SetStatus(StatusIcon.Info, "Disconnected.");
                });
            }, TaskScheduler.Default);
        }

        private void EnableDeviceControls(RemoteController controller, Dictionary<SpecialKey, bool> supported)
        {
            _keyboardBox.Enabled = controller != null;
            foreach (var pair in _keyButtons)
            {
                // A null map disables every button. Otherwise the map, built from _buttonKeys, has
                // an entry for each key.
                pair.Value.Enabled = supported != null && supported[pair.Key];
            }
            _wakeButton.Enabled = _propertiesButton.Enabled = controller != null;
            _rebootButton.Enabled = controller != null && controller.HasCapability(RemoteCapabilities.Reboot);
        }

        /// <summary>
        /// Runs a device call after the calls before it, reporting a failure in the status line.
        /// </summary>
        private void Enqueue(string action, Action<RemoteController> call)
        {
            // Captures the controller current at queue time. A later Disconnect does not change
            // what this call uses.
            RemoteController controller = _controller;
            if (controller == null)
            {
                return;
            }
            _queue = _queue.ContinueWith(t =>
            {
                try
                {
                    call(controller);
                }
                catch (Exception ex)
                {
                    // Runs on a worker thread; SetStatus posts the update to the UI.
                    SetStatus(StatusIcon.Error, action + " failed: " + ex.Message);
                }
            }, TaskScheduler.Default);
        }

        private void PollTimer_Tick(object sender, EventArgs e)
        {
            // While a capture is queued or running, ticks add none, so a slow device does not
            // build a backlog.
            if (_capturePending || _controller == null)
            {
                return;
            }
            _capturePending = true;
            Enqueue("Screen capture", c =>
            {
                try
                {
                    Image image = c.GetScreenCapture();
                    OnUI(() =>
                    {
                        // A capture from a controller that has since been replaced or cleared is
                        // not shown.
                        if (_controller == c)
                        {
                            Image old = _screen.Image;
                            _screen.Image = image;
                            // The old image is disposed only after the box holds the new one.
                            old?.Dispose();
                        }
                    });
                }
                finally
                {
                    // Cleared even when the capture throws; Enqueue's catch then reports the
                    // error.
                    _capturePending = false;
                }
            });
        }

        private void Screen_MouseUp(object sender, MouseEventArgs e)
        {
            Coordinate? start = ToImage(_mouseDownAt);
            Coordinate? end = ToImage(e.Location);
            // Both ends must fall on the image; either null drops the gesture.
            if (_controller == null || start == null || end == null)
            {
                return;
            }
            // Movement under 5 control pixels (horizontal plus vertical) is a tap. For example,
            // down at (10,10) and up at (12,11) gives 3, so it presses at the start point.
            // Anything larger swipes from start to end.
            if (Math.Abs(e.X - _mouseDownAt.X) + Math.Abs(e.Y - _mouseDownAt.Y) < 5)
            {
                if (_controller.HasCapability(RemoteCapabilities.PressScreen))
                    Enqueue("Press", c => c.PressScreen(start.Value));
            }
            else if (_controller.HasCapability(RemoteCapabilities.SwipeScreen))
            {
                Enqueue("Swipe", c => c.SwipeScreen(start.Value, end.Value));
            }
        }

        /// <summary>
        /// Turns a point on the picture box into image pixels; the image is zoomed and centred, so
        /// a point beside the image gives null.
        /// </summary>
        private Coordinate? ToImage(Point point)
        {
            Image image = _screen.Image;
            if (image == null)
            {
                return null;
            }
            // Zoom keeps the aspect ratio and centres the image. For a 820×500 box and 400×200
            // image, scale is min(2.05, 2.5) = 2.05, the image fills 820×410 with a 45 px top
            // margin, and point (410,250) maps to pixel (200,100).
            double scale = Math.Min((double)_screen.ClientSize.Width / image.Width, (double)_screen.ClientSize.Height / image.Height);
            int x = (int)((point.X - (_screen.ClientSize.Width - image.Width * scale) / 2) / scale);
            int y = (int)((point.Y - (_screen.ClientSize.Height - image.Height * scale) / 2) / scale);
            if (x < 0 || y < 0 || x >= image.Width || y >= image.Height)
            {
                return null;
            }
            return new Coordinate(x, y);
        }

        private void KeyboardBox_KeyDown(object sender, KeyEventArgs e)
        {
            SpecialKey key = e.KeyCode.GetSpecialKey();
            // Unmapped keys and any key held with Ctrl, Shift or Alt are left to the text box.
            if (key == SpecialKey.None || e.Modifiers != Keys.None)
            {
                return;
            }
            // Stops the matching KeyPress, so the key is not also sent as a character.
            e.SuppressKeyPress = true;
            Enqueue(key.ToString(), c =>
            {
                // Any mapped key can arrive here, not only the four buttons' keys, so support is
                // checked per press.
                if (c.IsSupported(key))
                    c.Press(key);
            });
        }

        /// <summary>
        /// Special keys were sent by KeyDown, so control characters are skipped.
        /// </summary>
        private void KeyboardBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            // The text box never keeps what is typed; it only captures keystrokes.
            e.Handled = true;
            // Each character is sent as its own one-character string.
            string text = e.KeyChar.ToString();
            if (!char.IsControl(e.KeyChar) && _controller != null && _controller.HasCapability(RemoteCapabilities.TypeOnKeyboard))
            {
                Enqueue("Type", c => c.Type(text));
            }
        }

        private void RebootButton_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(this, "Reboot the device?", "Reboot", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                Enqueue("Reboot", c => c.RebootDevice());
            }
        }

        private void PropertiesButton_Click(object sender, EventArgs e)
        {
            Enqueue("Properties", c =>
            {
                // Properties are read on the queue thread, one "name: value" line each, and the
                // box is shown through OnUI.
                Dictionary<string, string> properties = c.GetDeviceProperties();
                string text = string.Join(Environment.NewLine, properties.Select(p => p.Key + ": " + p.Value));
                OnUI(() => MessageBox.Show(this, text, "Device properties"));
            });
        }

        /// <summary>
        /// Logger may raise this from any thread; SetStatus marshals to the UI.
        /// </summary>
        private void Logger_OnWarn(object sender, LogEventArgs e) => SetStatus(StatusIcon.Warning, e.Message?.ToString());

        private void Logger_OnError(object sender, LogEventArgs e) => SetStatus(StatusIcon.Error, e.Message?.ToString());

        private void SetState(ConnectionState state)
        {
            // Writes the label directly, so it is only called from the UI thread.
            _stateLabel.Text = state.ToString();
        }

        private void SetStatus(StatusIcon icon, string message)
        {
            OnUI(() =>
            {
                _statusLabel.Image = GetIcon(icon).ToBitmap();
                _statusLabel.Text = message;
                // The tag records which icon kind is showing.
                _statusLabel.Tag = icon;
            });
        }

        private static Icon GetIcon(StatusIcon icon)
        {
            switch (icon)
            {
                case StatusIcon.Warning:
                    return SystemIcons.Warning;
                case StatusIcon.Error:
                    return SystemIcons.Error;
                case StatusIcon.Info:
                    return SystemIcons.Information;
                default:
                    // Any other kind, such as Ok, shows the shield icon.
                    return SystemIcons.Shield;
            }
        }

        /// <summary>
        /// Runs an action on the UI thread; from a worker it is posted, and dropped once the form
        /// is gone.
        /// </summary>
        private void OnUI(Action action)
        {
            // On the UI thread the action runs at once, without needing a window handle.
            if (Thread.CurrentThread == _uiThread)
            {
                action();
                return;
            }
            try
            {
                // Without a handle, BeginInvoke has nowhere to post, so the action is skipped. An
                // InvalidOperationException from a handle destroyed meanwhile is swallowed,
                // dropping the action.
                if (IsHandleCreated)
                    BeginInvoke(action);
            }
            catch (InvalidOperationException)
            {
            }
        }
    }
}
