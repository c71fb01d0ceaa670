using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// Generates collection of widgets based on the payload sent by device.
    /// </summary>
    static class WidgetFactory
    {
        /// <summary>
        /// Gets a collection of widgets based on the actual data that is sent by the device
        /// </summary>
        /// <param name="snmpWidgetData">WidgetData as <see cref="SnmpOidValue"/></param>
        /// <returns>The list of widgets with widget properties as a collection in the corresponding widget object</returns>
        public static WidgetCollection GetWidgets(IEnumerable<SnmpOidValue> snmpWidgetData)
        {
            // Each string in the device data becomes one widget, and the collection keeps the
            // order in which the widgets were assembled.
            var widgets = new List<Widget>();
            var data = GetWidgetData(snmpWidgetData);
            foreach (string properties in data) {
                var aWidgetProperties = new WidgetProperties(properties);
                widgets.Add(new Widget(aWidgetProperties));
            }

            return new WidgetCollection(widgets);
        }

        /// <summary>
        /// The logic to obtain chunks of widgetdata on the basis of widgetID occurrances. The logic is based on the 
        /// principle that a valid widget starts with a WidgetID. Hence, forming substrings of one complete widget data 
        /// will give the necessary information
        /// </summary>
        /// <param name="snmpDataCollection">The raw data sent by device</param>
        /// <returns>
        /// A list of widgetdata chunks. The individual chunk is formed by selecting words that occur in the data. 
        /// For instance "PP58;x=4;y=7;WidgetID=21;state=1;Pa=14,5370161" is one
        /// long chunk of data. We grab substrings of the data such as (PP5, x, y, WidgetID, state, Pa etc)
        /// </returns>
        private static List<string> GetWidgetData(IEnumerable<SnmpOidValue> snmpDataCollection)
        {
            var result = new List<string>();
            var stringBuilder = new StringBuilder();

            // Each value must start with a decimal length followed by ';'. A prefix that is not a
            // number throws a FormatException from Convert.ToInt32.
            foreach (string snmpData in snmpDataCollection.Select(n => n.ToString())) {
                string sizeIntAsArray = snmpData.Split(';').First();
                int size = Convert.ToInt32(sizeIntAsArray, CultureInfo.InvariantCulture);
                int sizeOfToken = sizeIntAsArray.Length + 1;
                // For example, "12;..." gives size 12 and sizeOfToken 3, so 12 characters are
                // taken starting at index 3. If the declared size runs past the end, the count is
                // clamped to the remaining text. Text beyond the declared size is dropped.
                int shiftCount = (size + sizeOfToken) > snmpData.Length ? (snmpData.Length - sizeOfToken) : size;
                string strippedSnmpData = snmpData.Substring(sizeOfToken, shiftCount);

                // A chunk containing "WidgetID" starts a new widget, so the text buffered so far
                // is flushed as the previous widget. Chunks without it are appended to the current
                // buffer, even ahead of the first WidgetID.
                if (strippedSnmpData.Contains("WidgetID")) {
                    if (!string.IsNullOrEmpty(stringBuilder.ToString())) {
                        result.Add(stringBuilder.ToString());
                    }

                    stringBuilder.Clear();
                    stringBuilder.Append(strippedSnmpData);
                }
                else {
                    stringBuilder.Append(strippedSnmpData);
                }
            }

            // The last widget has no following WidgetID chunk to flush it, so it is added here.
            if (!string.IsNullOrEmpty(stringBuilder.ToString())) {
                result.Add(stringBuilder.ToString());
            }

            return result;
        }
    }
}
