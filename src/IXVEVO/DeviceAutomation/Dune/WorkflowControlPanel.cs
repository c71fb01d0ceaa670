namespace IXVEVO.DeviceAutomation.Dune
{
    using IXVEVO.DeviceAutomation.Dune.QmlTest;

    /// <summary>
    /// This class emulates the Workflow touch control panel
    /// </summary>
    public class WorkflowControlPanel : QmlTest.QmlTestServer, IDuneControlPanel
    {
        /// <summary>
        /// An empty selector addresses the window itself, so x and y are screen coordinates
        /// </summary>
        private const string Screen = "";

        /// <summary>
        /// One wheel notch
        /// </summary>
        private const int ScrollStep = 120;

        /// <summary>
        /// Initializes an instance of the <see cref="WorkflowControlPanel" /> class
        /// </summary>
        /// <param name="address">Server address</param>
        /// <param name="port">Server port</param>
        public WorkflowControlPanel(string address, int port)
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
        /// Taps the screen at the coordinate
        /// </summary>
        public void PressScreen(Coordinate coordinate)
        {
            Mouse(MOUSE.CLICK, Screen, 0, coordinate.X, coordinate.Y, MOUSE_BTN.LEFT, 0, 0);
        }
        /// <summary>
        /// Scrolls up one wheel notch
        /// </summary>
        public void ScrollUp()
        {
            Mouse(MOUSE.WHEEL, Screen, 0, 0, 0, MOUSE_BTN.LEFT, 0, ScrollStep);
        }
        /// <summary>
        /// Scrolls down one wheel notch
        /// </summary>
        public void ScrollDown()
        {
            Mouse(MOUSE.WHEEL, Screen, 0, 0, 0, MOUSE_BTN.LEFT, 0, -ScrollStep);
        }
        /// <summary>
        /// Scrolls left one wheel notch
        /// </summary>
        public void ScrollLeft()
        {
            Mouse(MOUSE.WHEEL, Screen, 0, 0, 0, MOUSE_BTN.LEFT, ScrollStep, 0);
        }
        /// <summary>
        /// Scrolls right one wheel notch
        /// </summary>
        public void ScrollRight()
        {
            Mouse(MOUSE.WHEEL, Screen, 0, 0, 0, MOUSE_BTN.LEFT, -ScrollStep, 0);
        }
        /// <summary>
        /// Types the text into the element the selector finds
        /// </summary>
        /// <param name="querySelector">The text field</param>
        /// <param name="text">The text to type</param>
        public void SetText(string querySelector, string text)
        {
            Keyboard(KEY.CLICK, querySelector, text);
        }
    }
}
