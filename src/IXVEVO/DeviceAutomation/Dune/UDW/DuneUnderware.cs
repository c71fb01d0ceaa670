using System;
using System.Collections.Generic;
using Newtonsoft.Json.Linq;
using System.Threading;

namespace IXVEVO.DeviceAutomation.Dune.UDW
{

    /// <summary>
    /// Root object of the device API: each app found registered on the device becomes a dynamic
    /// member named after its appPortDict key.
    /// </summary>
    class DuneUnderware: DynamicObjectBase
    {
        private const int THREADX_PORT = 5027;
        private string _targetIP;
        private int _port;
        Dictionary <string, DuneUnderwareApp> _apps;

        public DuneUnderware(string ip, int port = 9103, int timeout = 60)
        {
            _targetIP = ip;
            _port = port;
            _apps = new Dictionary <string, DuneUnderwareApp>();
            TclRestClient client = new TclRestClient(ip, "connectivityApp"); //general name.

            bool isCommandRunning = false;
            bool isReady = false;
            string PUB_isSystemInitialized = "PUB_isSystemInitialized";
            string PUB_isSystemGraphsConnected = "PUB_isSystemGraphsConnected";
            var commandToCheck = "SystemSchedulerUw_" + PUB_isSystemInitialized;

            // Check whether systemInit is done
            var startTime = DateTime.Now;
            var endTime = startTime.AddSeconds(timeout);
            var itemList = String.Empty;

            // Two-stage wait: first until the readiness command exists, then until both flags
            // report 1; every retry sleeps one second and all of it shares one timeout.
            while (DateTime.Now < endTime)
            {
                // Once the command has been seen, it is not looked up again on later passes.
                if (!isCommandRunning)
                {
                    try
                    {
                        // "info commands X" echoes X only when that command is defined, so
                        // anything else means the scheduler is not up yet.
                        var result = client.Execute("info commands " + commandToCheck, 15);
                        if (!result.Trim().Equals(commandToCheck))
                        {
                            System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1));
                            continue;
                        }
                    }
                    catch (UDWException)
                    {
                        // In this stage it's OK to get exception since some parts are not initalized yet.
                        System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1));
                        continue;
                    }
                }

                // Set before the flags are read so a timeout can tell "command never appeared"
                // from "never went ready".
                isCommandRunning = true;
                if (!isReady)
                {
                    var result1 = client.Execute("SystemScheduler " + PUB_isSystemInitialized, 15);
                    var result2 = client.Execute("SystemScheduler " + PUB_isSystemGraphsConnected, 15);

                    if (!result1.Trim().Equals("1") || !result2.Trim().Equals("1"))
                    {
                        System.Threading.Thread.Sleep(TimeSpan.FromSeconds(1));
                        // One of these aren't ready yet.
                        continue;
                    }
                }
                //UDW should be ready
                isReady = true;
                // Fetched only after readiness; an exception here is not caught and ends
                // construction.
                itemList = client.Execute("Framework getPublicUdwApi", 15);
                break;
            }

            // Reached only through the timeout, since the ready path always breaks out.
            if (!isReady)
            {
                if (isCommandRunning)
                    throw new UDWException("DuneUnderware.__init__: SystemScheduler PUB_isSystemInitialized never went READY"); //no need to wait for this timed out thing anymore
                else
                    throw new UDWException("DuneUnderware.__init__: SystemScheduler PUB_isSystemInitialized command missing");
            }
            // Framework getPublicUdwApi will return UDW token in b64 format ex.
            itemList = itemList.Trim('\r', '\n');
            // Drops a fixed 9-character prefix from the reply; the rest is base64 JSON.
            var item_list = itemList.Substring(9);
            // Restores stripped padding: a length of 10 gets 2 '=' to reach 12, a length of 12
            // gets none.
            item_list += new String('=', (4 - item_list.Length % 4) % 4);
            var apiMapping = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(item_list));

            JObject config = JObject.Parse(apiMapping);

            // Fallback port map used when the device does not send one.
            if (config.GetValue("appPortDict") == null)
            {
                var appPortDict = "{\r\n    \"mainApp\": 9103,\r\n    \"mainUiApp\": 9113,\r\n    \"connectivityApp\": 9123,\r\n }";
                JObject appPortToken = JObject.Parse(appPortDict);
                config["appPortDict"] = appPortToken;
            }

            // On any target revision without "x86", a threadX app with a single PUB_execute
            // command is added by hand, since the device config does not describe it.
            if (!config["tgt_rev"].ToString().Contains("x86"))
            {
                config["appPortDict"]["threadX"] = THREADX_PORT;
                var udwThreadXDict = "{\"commands\": {\"PUB_execute\": {\"returnType\": \"const char *\",\"args\": [[\"const char *\", \"command\"]]}}}";
                JObject udwThreadXToken = JObject.Parse(udwThreadXDict);
                config["udwDict"]["threadX"] = udwThreadXToken;
            }

            foreach (var item in (JObject)(config["appPortDict"]))
            {
                // Verify app is still there
                var result = client.Execute("SystemScheduler PUB_isProcessSchedulerRegistered " + item.Key);
                // Throws if the reply does not start with an integer (text after ':' is ignored).
                int appIsThere = Int32.Parse(result.Trim().Split(':')[0].Trim());

                // Note that this won't work for 2.2a-x86 images because threadx isn't registered
                // We check for the command udw.threadX.PUB_execute using "SystemSchedulerUw_isProcessSchedulerRegistered commandStr" intead of PUB_isProcessSchedulerRegistered
                if (appIsThere == 1 || (item.Key.Equals("threadX") && appIsThere > 0))
                {
                    // app is indeed present or its threadx (in case its threadx, it'll return 2:ThreadName [status:3])
                    if (item.Value is JValue)
                    {
                        // Entries are either a bare port number or an array whose element 1 is the
                        // port.
                        var app = new DuneUnderwareApp(_targetIP, (int)item.Value, item.Key, (JObject)config["udwDict"]);
                        dictionary[item.Key] = app;

                    }
                    else if (item.Value is JArray)
                    {
                        // Here the values are arrays of name and port
                        var app = new DuneUnderwareApp(_targetIP, (int)item.Value[1], item.Key, (JObject)config["udwDict"]);
                        dictionary[item.Key] = app;
                    }
                    else
                    {
                        var test = item.Value.GetType();
                        throw new Exception(String.Format("Token Value type is {0}, error rasied from DuneUnderware", test));
                    }
                }
            }

            // The QML test server is not in the API list; its operations name the app they go to.
            dictionary["SpiceTestServer"] = new SpiceTestServer();
        }

    }
}
