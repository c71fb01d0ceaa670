namespace IXVEVO.DeviceAutomation.Dune.UDW
{
    /// <summary>
    /// The QML test server of a UI app, reached over the same command endpoint as the app's
    /// components: each operation runs "SpiceTestServer PUB_&lt;operation&gt; args" with the app as
    /// the target and returns the reply text.
    /// </summary>
    class SpiceTestServer
    {
        /// <summary>
        /// The request is passed on as it comes, so the braces callers put around the JSON make it
        /// a single word on the device.
        /// </summary>
        public string mouseOperation(DuneUnderwareApp app, string request)
        {
            return Execute(app, "mouseOperation", request);
        }

        public string keyboardOperation(DuneUnderwareApp app, string request)
        {
            return Execute(app, "keyboardOperation", request);
        }

        public string propertyOperation(DuneUnderwareApp app, string request)
        {
            return Execute(app, "propertyOperation", request);
        }

        public string settingsOperation(DuneUnderwareApp app)
        {
            return Execute(app, "settingsOperation", null);
        }

        public string screenshotOperation(DuneUnderwareApp app)
        {
            return Execute(app, "screenshotOperation", null);
        }

        public string isOnHomeScreen(DuneUnderwareApp app)
        {
            return Execute(app, "isOnHomeScreen", null);
        }

        public string getObjectTreeHeirarchy(DuneUnderwareApp app, string root)
        {
            return Execute(app, "getObjectTreeHeirarchy", root);
        }

        private static string Execute(DuneUnderwareApp app, string operation, string argument)
        {
            var script = "SpiceTestServer PUB_" + operation + (argument == null ? "" : " " + argument);
            return app.Execute(script);
        }
    }
}
