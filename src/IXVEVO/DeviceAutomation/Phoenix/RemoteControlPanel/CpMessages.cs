/*
 * Defines the wrapped SOAP message contracts exchanged with the device's control-panel service,
 * mostly as one request type and one response type per query. Each contract's WrapperName sets the
 * XML element that wraps the body in the urn:wsdisp namespace, while every body member uses an
 * empty namespace, so its child element is unqualified. WCF fills the private readonly fields
 * through the parameterless constructors when it reads a message, and read-only properties expose
 * them. The second constructors build instances directly from given values. Most responses pair a
 * count with one string holding the listed items, and nothing here checks that the two agree.
 */
using System.ServiceModel;

namespace IXVEVO.DeviceAutomation.Phoenix.RemoteControlPanel
{
    /// <summary>
    /// Has no body members, so the message body is just the empty cpGetAvailableAnimations wrapper;
    /// the same holds for every request type here except AvailableMenusRequest.
    /// </summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpGetAvailableAnimations", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableAnimationsRequest
    {
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpAnimationsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableAnimationsResponse
    {
        /// <summary>
        /// WCF maps each child element to a field by its Name and empty Namespace, so renaming the
        /// C# field is harmless, but changing Name stops the element from being read.
        /// </summary>
        [MessageBodyMember(Name = "numAnims", Namespace = "")]
        private readonly int _numberOfAnimations;

        /// <summary>
        /// The whole animation list arrives as a single string; this type does no splitting or
        /// parsing of it.
        /// </summary>
        [MessageBodyMember(Name = "anims", Namespace = "")]
        private readonly string _animations;

        public int NumberOfAnimations => _numberOfAnimations;
        public string Animations => _animations;

        /// <summary>
        /// Used when WCF deserializes a message; the fields stay at 0 and null until WCF sets them
        /// from the body.
        /// </summary>
        public AvailableAnimationsResponse()
        {
        }

        /// <summary>
        /// Values are stored as given, with no check that numberOfAnimations matches the contents
        /// of animations.
        /// </summary>
        public AvailableAnimationsResponse(int numberOfAnimations, string animations)
        {
            _numberOfAnimations = numberOfAnimations;
            _animations = animations;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpGetAvailableIcons", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableIconsRequest
    {
    }

    /// <summary>
    /// The response wrapper name is unrelated to its request's (cpGetAvailableIcons versus
    /// cpIconsResponseType), so each name must match what the device sends on its own.
    /// </summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpIconsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableIconsResponse
    {
        [MessageBodyMember(Name = "numIcons", Namespace = "")]
        private readonly int _numberOfIcons;

        [MessageBodyMember(Name = "icons", Namespace = "")]
        private readonly string _icons;

        public int NumberOfIcons => _numberOfIcons;
        public string Icons => _icons;

        public AvailableIconsResponse()
        {
        }

        public AvailableIconsResponse(int numberOfIcons, string icons)
        {
            _numberOfIcons = numberOfIcons;
            _icons = icons;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpGetAvailableMenuBars", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableMenuBarsRequest
    {
    }

    /// <summary>
    /// Same count-plus-string shape as the other list responses, here read from numMenuBars and
    /// menuBars.
    /// </summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpAvailableMenuBarsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableMenuBarsResponse
    {
        [MessageBodyMember(Name = "numMenuBars", Namespace = "")]
        private readonly int _numberOfMenuBars;

        [MessageBodyMember(Name = "menuBars", Namespace = "")]
        private readonly string _menuBars;

        public int NumberOfMenuBars => _numberOfMenuBars;
        public string MenuBars => _menuBars;

        public AvailableMenuBarsResponse()
        {
        }

        public AvailableMenuBarsResponse(int numberOfMenuBars, string menuBars)
        {
            _numberOfMenuBars = numberOfMenuBars;
            _menuBars = menuBars;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpGetAvailableMenus", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableMenusRequest
    {
        /// <summary>
        /// The only request with a body value: the menu bar whose menus are wanted, sent as an
        /// unqualified menubar element.
        /// </summary>
        [MessageBodyMember(Name = "menubar", Namespace = "")]
        private readonly string _menuBar;

        public string MenuBar => _menuBar;

        public AvailableMenusRequest()
        {
        }

        /// <summary>
        /// menuBar is stored as given; this constructor makes no null or empty check.
        /// </summary>
        public AvailableMenusRequest(string menuBar)
        {
            _menuBar = menuBar;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpAvailableMenusResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableMenusResponse
    {
        [MessageBodyMember(Name = "numMenus", Namespace = "")]
        private readonly int _numberOfMenus;

        [MessageBodyMember(Name = "menus", Namespace = "")]
        private readonly string _menus;

        public int NumberOfMenus => _numberOfMenus;
        public string Menus => _menus;

        public AvailableMenusResponse()
        {
        }

        public AvailableMenusResponse(int numberOfMenus, string menus)
        {
            _numberOfMenus = numberOfMenus;
            _menus = menus;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpDevicePhysicalButtonCaps", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailablePhysicalButtonsRequest
    {
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpPhysicalButtonCapsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailablePhysicalButtonsResponse
    {
        /// <summary>
        /// This count element is numPhysicalButtons, while AvailableVirtualButtonsResponse reads
        /// numButtons into a field of the same name, so the Name in the attribute, not the field
        /// name, decides which element is read.
        /// </summary>
        [MessageBodyMember(Name = "numPhysicalButtons", Namespace = "")]
        private readonly int _numberOfButtons;

        [MessageBodyMember(Name = "buttons", Namespace = "")]
        private readonly string _buttons;

        public int NumberOfButtons => _numberOfButtons;
        public string Buttons => _buttons;

        public AvailablePhysicalButtonsResponse()
        {
        }

        public AvailablePhysicalButtonsResponse(int numberOfButtons, string buttons)
        {
            _numberOfButtons = numberOfButtons;
            _buttons = buttons;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpGetAvailableVirtualButtons", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableVirtualButtonsRequest
    {
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpVirtualButtonsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableVirtualButtonsResponse
    {
        [MessageBodyMember(Name = "numButtons", Namespace = "")]
        private readonly int _numberOfButtons;

        [MessageBodyMember(Name = "buttons", Namespace = "")]
        private readonly string _buttons;

        public int NumberOfButtons => _numberOfButtons;
        public string Buttons => _buttons;

        public AvailableVirtualButtonsResponse()
        {
        }

        public AvailableVirtualButtonsResponse(int numberOfButtons, string buttons)
        {
            _numberOfButtons = numberOfButtons;
            _buttons = buttons;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpGetAvailableWidgets", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableWidgetsRequest
    {
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpWidgetsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class AvailableWidgetsResponse
    {
        [MessageBodyMember(Name = "numWidgets", Namespace = "")]
        private readonly int _numberOfWidgets;

        [MessageBodyMember(Name = "widgets", Namespace = "")]
        private readonly string _widgets;

        public int NumberOfWidgets => _numberOfWidgets;
        public string Widgets => _widgets;

        public AvailableWidgetsResponse()
        {
        }

        public AvailableWidgetsResponse(int numberOfWidgets, string widgets)
        {
            _numberOfWidgets = numberOfWidgets;
            _widgets = widgets;
        }
    }

    /// <summary>
    /// This pair's wrapper names drop the cp prefix but stay in urn:wsdisp, with the response
    /// ending in ResponseType like the others.
    /// </summary>
    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceCapsRequest", WrapperNamespace = "urn:wsdisp")]
    public sealed class DisplayInfoRequest
    {
    }

    [MessageContract(IsWrapped = true, WrapperName = "ScreenDeviceCapsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class DisplayInfoResponse
    {
        /// <summary>
        /// These flags arrive as LedmEnabled values rather than booleans and are turned into bool
        /// by the properties below.
        /// </summary>
        [MessageBodyMember(Name = "graphical", Namespace = "")]
        private readonly LedmEnabled _graphical;

        [MessageBodyMember(Name = "color", Namespace = "")]
        private readonly LedmEnabled _color;

        [MessageBodyMember(Name = "ascii", Namespace = "")]
        private readonly LedmEnabled _ascii;

        [MessageBodyMember(Name = "screenMemorySize", Namespace = "")]
        private readonly int _screenMemorySize;

        /// <summary>
        /// vertRes and horzRes are separate elements; the order in which the fields are declared
        /// does not change which element fills which field.
        /// </summary>
        [MessageBodyMember(Name = "vertRes", Namespace = "")]
        private readonly int _verticalResolution;

        [MessageBodyMember(Name = "horzRes", Namespace = "")]
        private readonly int _horizontalResolution;

        [MessageBodyMember(Name = "numLines", Namespace = "")]
        private readonly int _numberOfLines;

        [MessageBodyMember(Name = "numChars", Namespace = "")]
        private readonly int _numberOfChars;

        [MessageBodyMember(Name = "bpp", Namespace = "")]
        private readonly int _bpp;

        [MessageBodyMember(Name = "numberOfScreens", Namespace = "")]
        private readonly int _numberOfScreens;

        [MessageBodyMember(Name = "touchEnabled", Namespace = "")]
        private readonly LedmEnabled _touchEnabled;

        [MessageBodyMember(Name = "gestureEnabled", Namespace = "")]
        private readonly LedmEnabled _gestureEnabled;

        /// <summary>
        /// Only LedmEnabled.True reads as true; any other value of the field, including the one it
        /// holds if it is never set, reads as false.
        /// </summary>
        public bool Graphical => _graphical == LedmEnabled.True;
        public bool Color => _color == LedmEnabled.True;
        public bool Ascii => _ascii == LedmEnabled.True;
        public int ScreenMemorySize => _screenMemorySize;
        public int VerticalResolution => _verticalResolution;
        public int HorizontalResolution => _horizontalResolution;
        public int NumberOfLines => _numberOfLines;
        public int NumberOfChars => _numberOfChars;
        public int Bpp => _bpp;
        public int NumberOfScreens => _numberOfScreens;
        public bool TouchEnabled => _touchEnabled == LedmEnabled.True;
        public bool GestureEnabled => _gestureEnabled == LedmEnabled.True;

        public DisplayInfoResponse()
        {
        }

        /// <summary>
        /// All twelve values are positional, and eight of them are int, so swapping
        /// verticalResolution and horizontalResolution or similar neighbours compiles silently and
        /// transposes the data.
        /// </summary>
        public DisplayInfoResponse(LedmEnabled graphical, LedmEnabled color, LedmEnabled ascii, int screenMemorySize, int verticalResolution, int horizontalResolution, int numberOfLines, int numberOfChars, int bpp, int numberOfScreens, LedmEnabled touchEnabled, LedmEnabled gestureEnabled)
        {
            _graphical = graphical;
            _color = color;
            _ascii = ascii;
            _screenMemorySize = screenMemorySize;
            _verticalResolution = verticalResolution;
            _horizontalResolution = horizontalResolution;
            _numberOfLines = numberOfLines;
            _numberOfChars = numberOfChars;
            _bpp = bpp;
            _numberOfScreens = numberOfScreens;
            _touchEnabled = touchEnabled;
            _gestureEnabled = gestureEnabled;
        }
    }

    [MessageContract(IsWrapped = true, WrapperName = "cpDeviceLEDCapsRequest", WrapperNamespace = "urn:wsdisp")]
    public sealed class LedStatusRequest
    {
    }

    /// <summary>
    /// The LED data comes as one string next to its count; this type only carries it and does not
    /// split it into names and states.
    /// </summary>
    [MessageContract(IsWrapped = true, WrapperName = "cpLEDsResponseType", WrapperNamespace = "urn:wsdisp")]
    public sealed class LedStatusResponse
    {
        [MessageBodyMember(Name = "numLEDs", Namespace = "")]
        private readonly int _numberOfLeds;

        [MessageBodyMember(Name = "leds", Namespace = "")]
        private readonly string _ledInfo;

        public int NumberOfLeds => _numberOfLeds;
        public string LedInfo => _ledInfo;

        public LedStatusResponse()
        {
        }

        /// <summary>
        /// Values are stored as given, with no check that numberOfLeds agrees with ledInfo.
        /// </summary>
        public LedStatusResponse(int numberOfLeds, string ledInfo)
        {
            _numberOfLeds = numberOfLeds;
            _ledInfo = ledInfo;
        }
    }
}
