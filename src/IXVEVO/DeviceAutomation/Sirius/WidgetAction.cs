/*
 * Lists actions on a widget, numbered 0 to 16 without gaps, each tagged with a SiriusPayload
 * attribute that holds its camel-case text.
 */
namespace IXVEVO.DeviceAutomation.Sirius
{
    /// <summary>
    /// Action that can be performed on a widget.
    /// </summary>
    public enum WidgetAction
    {
        /// <summary>
        /// Select is 0, so an unset WidgetAction reads as Select; there is no None member.
        /// </summary>
        [SiriusPayload("select")]
        Select = 0,
        [SiriusPayload("scrollNext")]
        ScrollNext = 1,
        [SiriusPayload("scrollPrev")]
        ScrollPrev = 2,
        [SiriusPayload("increment")]
        Increment = 3,
        [SiriusPayload("decrement")]
        Decrement = 4,
        [SiriusPayload("slideForward")]
        SlideForward = 5,
        [SiriusPayload("slideBackward")]
        SlideBackward = 6,
        [SiriusPayload("setValue")]
        SetValue = 7,
        [SiriusPayload("check")]
        Check = 8,
        [SiriusPayload("toggle")]
        Toggle = 9,
        [SiriusPayload("play")]
        Play = 10,
        [SiriusPayload("pause")]
        Pause = 11,
        [SiriusPayload("stop")]
        Stop = 12,
        [SiriusPayload("tap")]
        Tap = 13,
        /// <summary>
        /// Each member's text is its name with the first letter lowercased; for example, TapAndHold
        /// becomes tapAndHold.
        /// </summary>
        [SiriusPayload("tapAndHold")]
        TapAndHold = 14,
        [SiriusPayload("pan")]
        Pan = 15,
        [SiriusPayload("multiTap")]
        MultiTap = 16
    }
}
