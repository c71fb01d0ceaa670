using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// Represents a value returned from the browser via the debugging protocol.
    /// </summary>
    public sealed class WebInspectorResponse
    {
        private readonly Dictionary<string, object> _result;

        internal WebInspectorResponse(Dictionary<string, object> result)
        {
            _result = result;
        }

        /// <summary>
        /// Gets the raw value of the response returned by JSON deserializer.
        /// </summary>
        /// <returns>Value as returned by JSON deserializer.</returns>
        public Dictionary<string, object> GetRaw()
        {
            return _result;
        }

        /// <summary>
        /// Gets the value returned by the script injection.
        /// </summary>
        /// <returns>Returned value, or null if no value returned from script session.</returns>
        public string GetValue()
        {
            // A missing "value" key or a JSON null both return null.
            var retValue = _result.TryGetValue("value", out var value) ? value?.ToString() : null;

            return retValue;
        }

        /// <summary>
        /// Gets the value returned by the script injection as a structure.
        /// </summary>
        /// <typeparam name="T">The struct to convert the value to.</typeparam>
        /// <returns>Returned value, or throws if the convert isn't possible.</returns>
        public T GetValue<T>() where T : struct
        {
            T returnValue = Cast<T>(_result["value"]);

            return returnValue;
        }

        /// <summary>
        /// Gets a value from an object within an object graph returned by the browser.
        /// </summary>
        /// <remarks>
        /// Use to access object properties by key. Will throw an exception if the value returned is not an object.
        /// </remarks>
        /// <param name="key">Name of the object key to return the value of. Case sensitive.</param>
        /// <returns>The value associated with the key.</returns>
        /// <exception cref="InvalidOperationException">If the value returned is not an object.</exception>
        public string GetValue(string key) => GetValueObject(key).ToString();

        /// <summary>
        /// Gets a value from an object within an object graph returned by the browser.
        /// </summary>
        /// <remarks>
        /// Use to access object properties by key. Will throw an exception if the value returned is not an object.
        /// </remarks>
        /// <typeparam name="T">The struct to convert the value to.</typeparam>
        /// <param name="key">Name of the object key to return the value of. Case sensitive.</param>
        /// <returns>The value associated with the key.</returns>
        /// <exception cref="InvalidOperationException">If the value returned is not an object.</exception>
        public T GetValue<T>(string key) where T : struct => Cast<T>(GetValueObject(key));

        /// <summary>
        /// Gets the value returned by the script injection as an enumerable of strings.
        /// </summary>
        /// <remarks>
        /// Use to access values within an array.
        /// </remarks>
        /// <returns>The items within a returned array.</returns>
        /// <exception cref="InvalidOperationException">If the value returned is not an array.</exception>
        public IEnumerable<string> GetArray()
        {
            var returnValue = GetArrayObject().Select(n => n.ToString());

            return returnValue;
        }

        /// <summary>
        /// Gets the value returned by the script injection.
        /// </summary>
        /// <remarks>
        /// Use to access values within an array.
        /// </remarks>
        /// <typeparam name="T">The struct to convert the value to.</typeparam>
        /// <returns>The items within a returned array.</returns>
        /// <exception cref="InvalidOperationException">If the value returned is not an array.</exception>
        public IEnumerable<T> GetArray<T>() where T : struct
        {
            var returnValue = GetArrayObject().Select(n => Cast<T>(n));

            return returnValue;
        }

        /// <summary>
        /// Gets the object graph returned by the debugging service for the given key, if available.
        /// </summary>
        /// <param name="key">Name of the object key to return the value of. Case sensitive.</param>
        /// <returns>Object graph returned by the debugging service.</returns>
        /// <exception cref="InvalidOperationException">If the value returned is not an object or does not contain the requested key.</exception>
        private object GetValueObject(string key)
        {
            // The value must be a JSON object; a missing key throws KeyNotFoundException, not
            // InvalidOperationException.
            if (_result["value"] is Dictionary<string, object> value)
            {
                return value[key];
            }
            else
            {
                throw new InvalidOperationException("Response does not represent an object graph.");
            }
        }

        /// <summary>
        /// Gets the object array returned by the debugging service, if available.
        /// </summary>
        /// <returns>Object graph returned by the debugging service.</returns>
        /// <exception cref="InvalidOperationException">If the value returned is not an object array.</exception>
        private object[] GetArrayObject()
        {
            if (_result["value"] is object[] value)
            {
                return value;
            }
            else
            {
                throw new InvalidOperationException("Response does not represent an object array.");
            }
        }

        /// <summary>
        /// Converts a value to the specific type in a culture-sensitive manner.
        /// </summary>
        /// <typeparam name="T">Conversion type.</typeparam>
        /// <param name="result">Value to convert.</param>
        /// <returns>The converted value.</returns>
        private static T Cast<T>(object result) where T : struct
        {
            // Integral JSON numbers come back as int or decimal and convert here; out-of-range
            // values throw OverflowException.
            var returnValue = (T)Convert.ChangeType(result, typeof(T), CultureInfo.InvariantCulture);

            return returnValue;
        }
    }
}
