using System;
using System.Collections.Generic;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Represents a valid inspector page.
    /// </summary>
    public sealed class WebInspectorPage
    {
        /// <summary>
        /// Gets the fully qualified URI to the inspector page.
        /// </summary>
        public Uri Uri { get; }

        /// <summary>
        /// Gets a value indicating whether the inspector page is already connected to.
        /// </summary>
        public bool ClientConnected { get; }

        public int? PageId { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="WebInspectorPage" /> class.
        /// </summary>
        /// <remarks>
        /// This class is internal so that page objects can only be reliably obtained from
        /// debugger endpoint discovery.
        /// </remarks>
        /// <param name="address">Address of the inspector host.</param>
        /// <param name="port">Port the inspector listens on.</param>
        /// <param name="pageData">Page data from the inspector.</param>
        internal WebInspectorPage(string address, int port, Dictionary<string, object> pageData)
        {
            if (pageData.ContainsKey("webSocketDebuggerPath"))
            {
                // An explicit debugger path is preferred; otherwise the path is built from pageId
                // as devtools/page/<id>.
                Uri = new UriBuilder("ws", address, port, (string)pageData["webSocketDebuggerPath"]).Uri;
            }
            else if (pageData.ContainsKey("pageId"))
            {
                Uri = new UriBuilder("ws", address, port, "devtools/page/" + pageData["pageId"].ToString()).Uri;
            }
            else
            {
                throw new ArgumentException($"Page data does not have a web socket path.", nameof(pageData));
            }


            if (pageData.ContainsKey("clientConnected"))
            {
                // The cast requires a JSON boolean; any other type throws InvalidCastException,
                // which discovery does not catch.
                ClientConnected = (bool)pageData["clientConnected"];
            }
            else
            {
                throw new ArgumentException($"Page data does not have a client connected value.", nameof(pageData));
            }

            if (pageData.ContainsKey("pageId"))
            {
                // pageId wins over id; when neither key exists, PageId stays null.
                PageId = (int)pageData["pageId"];
            }
            else if (pageData.ContainsKey("id"))
            {
                PageId = (int)pageData["id"];
            }
        }
    }
}
