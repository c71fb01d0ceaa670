using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Newtonsoft.Json.Linq;


namespace IXVEVO.DeviceAutomation.Dune.UDW
{
    /// <summary>
    /// One device application; its members are component instances, and singleton commands sit
    /// directly on the app.
    /// </summary>
    class DuneUnderwareApp: DynamicObjectBase
    {
        private string _ip;
        private int _port;
        private Newtonsoft.Json.Linq.JObject _specs;
        private TclRestClient _client;
        public string AppName { get; private set; }

        public DuneUnderwareApp(string ip, int port, string appName, Newtonsoft.Json.Linq.JObject specs)
        {
            AppName = appName;
            _client = new TclRestClient(ip, appName);

            // 1st, get a list of all the instances that make each component
            var udwComponents = new Dictionary<string, List<string>>();
            // Then, get a reference list of all the commands in this application
            var udwCommands = new List<Tuple<string, string>>();

            // threadX has no framework to query, so a single empty-named instance is made, which
            // later becomes a singleton.
            if (appName.Equals("threadX", StringComparison.OrdinalIgnoreCase))
            {
                // In case of threadX app (unavailable on X86 platform image procecss) we need to manually create this component as there will be no framework to get this info from.
                udwComponents["threadXUw"] = new List<string>() { "" };
                udwCommands.Add(new Tuple<string, string>("threadXUw", "PUB_execute"));
            }
            else
            {
                var res = _client.Execute("Framework PUB_getInstances");
                // This will return "{Helper Helper2} {SyncPipe HelperPipe2} {SyncPipe HelperPipe3}"
                Regex rx = new Regex("{([a-zA-Z0-9_]+) ([a-zA-Z0-9_]+)}", RegexOptions.None);
                // Each "{A B}" pair is keyed by its first word, and the second word is added to
                // the list under that key.
                MatchCollection matches = rx.Matches(res);
                foreach (Match match in matches)
                {
                    var instance = match.Value.Trim('{').Trim('}');
                    var compName = instance.Split(' ')[0];
                    var instName = instance.Split(' ')[1];
                    if (!udwComponents.ContainsKey(compName))
                    {
                        udwComponents[compName] = new List<string>();
                    }
                    udwComponents[compName].Add(instName);
                }

                // Now, get all the commands
                var res2 = _client.Execute("info commands");
                // Matches names such as "Comp_PUB_cmd"; the split at the first '_' gives ("Comp",
                // "PUB_cmd"), so component names that contain '_' are cut at that underscore.
                rx = new Regex("([a-zA-Z0-9_]+)_PUB_([a-zA-Z0-9]+)", RegexOptions.None);
                MatchCollection matches2 = rx.Matches(res2);
                foreach (Match match in matches2)
                {
                    var fnc = match.Value.Split(new[] { '_' }, 2);
                    udwCommands.Add(new Tuple<string, string>(fnc[0], fnc[1]));
                }
            }

            // Create map between udwcomponents and their commands
            var CMPvsCMDs = new Dictionary<string, List<Tuple<string, string>>>();
            foreach (var cmd in udwCommands)
            {
                var componentKey = cmd.Item1;
                var commandStr = cmd.Item2;
                var adjustedCommandStr = commandStr.Replace("PUB_", "");
                // Commands missing from the spec are dropped, so only described commands are
                // exposed.
                if (!specs.ContainsKey(componentKey) || !((JObject)specs[componentKey]["commands"]).ContainsKey(commandStr))
                {
                    continue;
                }
            if (!CMPvsCMDs.ContainsKey(componentKey))
                {
                    CMPvsCMDs[componentKey] = new List<Tuple<string, string>>();
                }

                CMPvsCMDs[componentKey].Add(new Tuple<string, string>(adjustedCommandStr, specs[componentKey]["commands"][commandStr].ToString()));
            }
            // Create an UDW component per instance
            foreach (var key in CMPvsCMDs)
            {
                var componentName = key.Key;
                var commands = key.Value;

                // Components with no live instance are not exposed.
                if (!udwComponents.ContainsKey(componentName))
                {
                    // No instanace for udw component => no need for UDW component
                    continue;
                }

                foreach (var instance in udwComponents[componentName])
                {
                    // Removes the last two characters of the component name, so "threadXUw"
                    // becomes "threadX".
                    var appCompString = componentName.Substring(0, componentName.Length - 2);
                    // An empty instance name attaches the commands straight to this app object;
                    // the created component is not stored anywhere.
                    if (instance.Equals(""))
                    {
                        // Singleton
                        new DuneUnderwareAppComopnent(this, _client, appName, appCompString, instance, commands);
                    }
                    else
                    {
                        var c = new DuneUnderwareAppComopnent(null, _client, appName, appCompString, instance, commands);
                        dictionary[instance] = c;
                    }
                }
            }
        }

        public string Execute(string script, int timeOut = 10)
        {           
            var res = _client.Execute(script, timeOut);
            return res;
        }
    }
}
