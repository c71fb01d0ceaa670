/*
 * Reads and sets the engine working mode through the diagnostic driver of the underware
 * connection. Mode names travel as the Description strings of the enum values, in both directions.
 */
namespace IXVEVO.DeviceAutomation.Dune
{
    using System;
    using System.Linq;
    using System.ComponentModel;

    public sealed class DuneEngineManager
    {
        /// <summary>
        /// Declared dynamic so the nested mainApp.DiagnosticDriver calls resolve at run time, and
        /// no compile-time check covers those member names.
        /// </summary>
        private dynamic _udw;
        public enum EngineWorkingMode
        {
            [Description("NORMAL")]
            Normal = 0,
            [Description("MECHLESS")]
            Mechless,
            [Description("UNKNOWN")]
            Unknown
        }

        internal DuneEngineManager(UDW.DuneUnderware udw)
        {
            this._udw = udw ?? throw new ArgumentNullException(nameof(udw));
        }

        public EngineWorkingMode GetEngineWorkingMode()
        {
            string resultString = this._udw.mainApp.DiagnosticDriver.getEngineWorkingMode();
            resultString = resultString.Trim(new char[] { '\r', '\n' });
            // Keeps only the text after the last colon, for example "Mode:MECHLESS\r\n" becomes
            // "Mode:MECHLESS" after the trim and then "MECHLESS".
            resultString = resultString.Split(':').Last();
            try
            {
                return resultString.GetByDescription<EngineWorkingMode>(true);
            }
            catch (ArgumentException)
            {
                // A reply that matches no Description maps to Unknown instead of raising an error.
                return EngineWorkingMode.Unknown;
            }
        }

        public bool SetEngineWorkingMode(EngineWorkingMode mode)
        {
            string engineWorkingModeString = mode.GetDescription();
            string result = this._udw.mainApp.DiagnosticDriver.setEngineWorkingMode(engineWorkingModeString);

            // The check is a substring test, so "APIResult:OK" anywhere in the reply counts as
            // success.
            if (result.Contains("APIResult:OK"))
            {
                return true;
            }

            return false;
        }

    }
}
