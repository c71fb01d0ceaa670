using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Represents the collection of actions for a UI v2 Widget.
    /// </summary>
    public sealed class WidgetActionCollection : ReadOnlyCollection<WidgetAction>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WidgetActionCollection"/> class.
        /// </summary>
        /// <param name="actionsXml">The xml document containing actions reported for this widget.</param>
        internal WidgetActionCollection(XElement actionsXml) : base(BuildCollection(actionsXml))
        {
        }

        /// <summary>
        /// Builds the collection of widget actions based off an xml document.
        /// </summary>
        /// <param name="actionsXml">The xml document containing actions reported for this widget.</param>
        /// <returns>A IList of WidgetAction objects.</returns>
        private static IList<WidgetAction> BuildCollection(XElement actionsXml)
        {
            var actions = new List<WidgetAction>();

            // A missing Actions element gives an empty collection, not null.
            if (actionsXml != null)
            {
                var ns = actionsXml.GetDefaultNamespace();
                var actionElements = actionsXml.Elements(ns + "Action");

                foreach (var actionElement in actionElements)
                {
                    // Names are matched ignoring case, and any text that does not parse is dropped
                    // without an error.
                    var actionFlag = Enum.TryParse((string)actionElement ?? string.Empty, true, out WidgetAction action);

                    if (actionFlag)
                    {
                        // Duplicate actions are kept, so the same action can appear more than
                        // once.
                        actions.Add(action);
                    }
                }
            }

            return actions;
        }
    }
}
