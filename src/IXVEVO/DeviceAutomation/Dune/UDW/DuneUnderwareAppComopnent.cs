/*
 * Turns one UDW component instance's command specs into delegates that callers reach by name
 * through the dynamic dictionary; each delegate checks its arguments, builds a Tcl command line
 * and sends it through the TclRestClient shared with the owning app. The constructor parses each
 * method's JSON spec, maps the C++ type names to .NET types through U2CS_TYPES, and picks a
 * delegate shape from the argument count. Singleton components put their delegates on the parent
 * app instead of on themselves. Method then checks the arguments, quotes them with QuoteTclWord,
 * runs the script and converts the reply.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace IXVEVO.DeviceAutomation.Dune.UDW
{
    /// <summary>
    /// The dictionary is filled in the constructor with delegates keyed by method name, and
    /// DynamicObjectBase returns them on member lookup.
    /// </summary>
    class DuneUnderwareAppComopnent: DynamicObjectBase
    {
        private TclRestClient _client;
        private string _app;
        private string _component;
        /// <summary>
        /// The instance name starts every script sent. It is empty for a singleton, so a script
        /// such as " PUB_name" begins with a space.
        /// </summary>
        private string _instance;

        /// <summary>
        /// Matching is by exact string, so each spacing or const variant needs its own entry. Every
        /// signed and unsigned integer width maps to int. The empty name maps to null, which Method
        /// treats as "no return value" and answers with null.
        /// </summary>
        private Dictionary<string, Type> U2CS_TYPES = new Dictionary<string, Type>()
        {
            {"",  null },
            {"bool" ,typeof(Boolean) },

            {"std::string", typeof(string) },
            {"std::string const", typeof(string) },
            {"const std::string", typeof(string) },
            {"std::string const &", typeof(string) },
            {"const std::string &", typeof(string) },
            {"const std::string&", typeof(string) }, 
            {"char *", typeof(string) },
            {"char const *", typeof(string) },
            {"const char*", typeof(string) },
            {"const char *", typeof(string) },

            {"int32_t", typeof(int) },
            {"std::int32_t", typeof(int) },
            {"int16_t", typeof(int) },
            {"std::int16_t", typeof(int) },
            {"int8_t", typeof(int) },
            {"std::int8_t", typeof(int) },
			{"uint32_t", typeof(int) },
			{"std::uint32_t", typeof(int) },
			{"uint16_t", typeof(int) },
			{"std::uint16_t", typeof(int) },
			{"uint8_t", typeof(int) },
			{"std::uint8_t", typeof(int) },
            {"int", typeof(int) },
            {"const int &", typeof(int) },
            {"unsigned int", typeof(int) },
        };

        public DuneUnderwareAppComopnent(DuneUnderwareApp parent, TclRestClient client, string appName, string componentName, string instance, List<Tuple<string,string>>methods)
        {

            _client = client;
            _app = appName;
            _component = componentName;
            _instance = instance;

            foreach (var method in methods)
            {
                var methodName = method.Item1;
                var specsJSONStr = method.Item2;
                var specs = Newtonsoft.Json.Linq.JObject.Parse(specsJSONStr);

                var aTypes = new List<Type>();
                // Each arg entry is an array whose first element is the C++ type name, as in
                // ["const char *", "command"].
                foreach (Newtonsoft.Json.Linq.JArray arg in specs["args"])
                {
                    Type type = null;
                    try
                    {
                        type = U2CS_TYPES[arg[0].ToString()];
                    }
                    catch (Exception)
                    {
                        // An unknown argument type name falls back to string, so the caller must
                        // then pass a string.
                        type = typeof(string);
                    }
                    aTypes.Add(type);
                }

                var rType = (Type)null;
                if (U2CS_TYPES.ContainsKey(specs["returnType"].ToString()))
                {
                    // Only return types defined in the UWB cpp enabled lib are accepted for now (at this time, primitives only + std::string, see above list)
                    rType = U2CS_TYPES[specs["returnType"].ToString()];
                }
                else
                {
                    // Maybe it's a custom type who is also defined somewhere in projct/framework. By default convert it to a string
                    rType = typeof(string);
                }

                // The delegate shape follows the argument count. None gives Func<object>, and one
                // gives Func<object, object>, whose argument is wrapped in an array. Two or more
                // give Func<object[], object>, where the caller passes the array itself.
                if (aTypes.Count == 0)
                {
                    // methodName, aTypes and rType are declared inside the loop, so each delegate
                    // keeps its own values.
                    Func<object> aMethod = () => this.Method(methodName, aTypes, rType, null);
                    // A non-null parent marks a singleton. Its methods go straight onto the app,
                    // so they are called as app.name(...) rather than app.instance.name(...).
                    if (parent != null)
                        parent.dictionary[methodName] = aMethod;
                    else
                        dictionary[methodName] = aMethod;
                }
                else if (aTypes.Count == 1)
                {
                    Func <object, object> aMethod = (args) => this.Method(methodName, aTypes, rType, new[] { args });
                    if (parent != null)
                        parent.dictionary[methodName] = aMethod;
                    else
                        dictionary[methodName] = aMethod;
                }
                else
                {
                    Func <object[], object> aMethod = (args) => this.Method(methodName, aTypes, rType, args);
                    if (parent != null)
                        parent.dictionary[methodName] = aMethod;
                    else
                        dictionary[methodName] = aMethod;
                }
            }
        }

        private object Method(string name, List<Type> aTypes, Type rType, object[] args)
        {
            Logger.Debug(String.Format("Executing method [{0}] in app [{1}]", name, _app));
            if (aTypes.Count != 0)
            {
                if (aTypes.Count != args.Length)
                    throw new ArgumentException(string.Format("Wrong number of argument, expecting : {0}", aTypes.Count));
                for (int i = 0; i < args.Length; i++)
                {
                    // Types must match exactly. For a uint8_t argument the caller passes an int,
                    // and a long, or a string holding digits, is rejected.
                    if (!args[i].GetType().Equals(aTypes[i]))
                        throw new ArgumentException(string.Format("Argument {0} has wrong type (expecting: {1}, got:{2})", i, aTypes[i], args[i].GetType()));
                }
            }

            // Example: instance HelperPipe2, method send and args {"a b", 5} give the script
            // "HelperPipe2 PUB_send a\ b 5".
            var script = aTypes.Count == 0 ? _instance + " PUB_" + name : _instance + " PUB_" + name + " " + string.Join(" ", args.Select(arg => QuoteTclWord(arg)));
            var result = _client.Execute(script);
            Logger.Debug("Method execution result : " + result);
            // A bool result becomes false for "0" and true otherwise; every other type comes
            // back as the raw result string.
            if (rType != null && rType.Equals(typeof(Boolean)))
                return (object)!result.Equals("0");
            else 
                return rType != null ? (object)result : null;
        }

        // Makes an argument a single literal Tcl word so that it can't inject further commands
        private static string QuoteTclWord(object arg)
        {
            var text = Convert.ToString(arg);
            // A null or empty argument becomes the empty Tcl word {}.
            if (string.IsNullOrEmpty(text))
                return "{}";
            var quoted = new StringBuilder();
            // Letters, digits, '_', '-' and '.' pass unchanged, and any other character gets a
            // leading backslash, so a$b[c] becomes a\$b\[c\].
            foreach (var ch in text)
            {
                // Line breaks are dropped rather than escaped. TclRestClient also strips them from
                // the whole script.
                if (ch == '\r' || ch == '\n')
                    continue;
                // A quote is written as the octal escape \042.
                if (ch == '"')
                    quoted.Append("\\042");
                else if (char.IsLetterOrDigit(ch) || ch == '_' || ch == '-' || ch == '.')
                    quoted.Append(ch);
                else
                    quoted.Append('\\').Append(ch);
            }
            return quoted.ToString();
        }

    }

}
