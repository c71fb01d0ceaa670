/*
 * Lists widget states. Every state except Unknown, value 0, is tagged with a WidgetStateAttribute
 * that carries its text form.
 */
namespace IXVEVO.DeviceAutomation.Oz
{
    /// <summary>
    /// State of a widget.
    /// </summary>
    public enum WidgetState
    {
        Unknown = 0,
        [WidgetStateAttribute("Up")]
        Up = 1,
        [WidgetStateAttribute("Down")]
        Down = 2,
        /// <summary>
        /// Each of the two Modified states carries two comma-separated words, so its text is not a
        /// single token like the other states' text.
        /// </summary>
        [WidgetStateAttribute("Modified,Up")]
        ModifiedUp = 3,
        [WidgetStateAttribute("Modified,Down")]
        ModifiedDown = 4,
        [WidgetStateAttribute("Selected")]
        Selected = 5,
        [WidgetStateAttribute("Not_selected")]
        NotSelected = 6,
        [WidgetStateAttribute("Visible")]
        Visible = 7,
        [WidgetStateAttribute("Disabled")]
        Disabled = 8,
        [WidgetStateAttribute("Contention")]
        Contention = 9,
        [WidgetStateAttribute("Hidden")]
        Hidden = 10
    }
}
