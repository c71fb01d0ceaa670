/*
 * Chooses the RemoteController subclass for a connected device by matching its runtime type, and
 * for Dune devices also its control panel type. The first matching case wins. Callers get null for
 * unrecognised devices, and for a Dune device whose panel is neither a dial nor a workflow panel,
 * so they must check the result before use.
 */
using IXVEVO.DeviceAutomation.Dune;
using IXVEVO.DeviceAutomation.Jedi;
using IXVEVO.DeviceAutomation.Sirius;
using IXVEVO.DeviceAutomation.Oz;
using IXVEVO.DeviceAutomation.Phoenix;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal static class RemoteControllerFactory
    {
        public static RemoteController Create(IDevice device)
        {
            switch (device)
            {
                case DuneDevice dune:
                    if (dune.ControlPanel is ProSelectDialControlPanel)
                        return new RemoteControllerDuneDial(dune);
                    if (dune.ControlPanel is WorkflowControlPanel)
                        return new RemoteControllerDuneWorkflow(dune);
                    // Falls out of the switch to the null return below.
                    break;
                case JediOmniDevice jediOmni:
                    return new RemoteControllerJediOmni(jediOmni);
                case JediWindjammerDevice jediWindjammer:
                    return new RemoteControllerJediWindjammer(jediWindjammer);
                case JediFourLineDevice jediFourLine:
                    return new RemoteControllerJediFourLine(jediFourLine);
                case SiriusUIv2Device siriusUIv2:
                    return new RemoteControllerSiriusUIv2(siriusUIv2);
                case SiriusUIv3Device siriusUIv3:
                    return new RemoteControllerSiriusUIv3(siriusUIv3);
                case OzWindjammerDevice ozWindjammer:
                    return new RemoteControllerOzWindjammer(ozWindjammer);
                case OzFourLineDevice ozFourLine:
                    return new RemoteControllerOzFourLine(ozFourLine);
                case PhoenixNovaDevice phoenixNova:
                    return new RemoteControllerPhoenixNova(phoenixNova);
                case PhoenixMagicFrameDevice phoenixMagicFrame:
                    return new RemoteControllerPhoenixMagicFrame(phoenixMagicFrame);
            }

            // Also reached for a null device, since type patterns never match null.
            return null;
        }
    }
}
