using System;
using System.Drawing;
using System.Xml.Linq;

namespace IXVEVO.DeviceAutomation.Phoenix
{
    /// <summary>
    /// Represents a virtual button.
    /// </summary>
    public sealed class VirtualButton
    {
        /// <summary>
        /// Gets the virtual button name.
        /// </summary>
        public string Name { get; }

        /// <summary>
        /// Gets the virtual button text.
        /// </summary>
        public string Text { get; }

        /// <summary>
        /// Gets the button state.
        /// </summary>
        public string State { get; }

        /// <summary>
        /// Gets whether button is selected.
        /// </summary>
        public bool IsSelected { get; }

        /// <summary>
        /// Gets the location of the button.
        /// </summary>
        public Coordinate Location { get; }

        /// <summary>
        /// Gets the size of the button.
        /// </summary>
        public Size Size { get; }

        /// <summary>
        /// The name is the element's own text value; each other attribute that is missing falls
        /// back to null, false or zero.
        /// </summary>
        internal VirtualButton(XElement virtualButtonXml)
        {
            Name = (string)virtualButtonXml;
            Text = (string)virtualButtonXml.Attribute("text");
            State = (string)virtualButtonXml.Attribute("state");
            // A missing isSelected attribute counts as not selected, but a present value that
            // cannot be read as a boolean throws.
            IsSelected = (bool?)virtualButtonXml.Attribute("isSelected") ?? false;

            // A missing position gives the origin, so a zero location can mean either a real
            // origin or no position data.
            var x = (int?)virtualButtonXml.Attribute("x") ?? 0;
            var y = (int?)virtualButtonXml.Attribute("y") ?? 0;
            Location = new Coordinate(x, y);

            // A missing size gives a zero width or height, not an exception.
            var width = (int?)virtualButtonXml.Attribute("width") ?? 0;
            var height = (int?)virtualButtonXml.Attribute("height") ?? 0;
            Size = new Size(width, height);
        }

        /// <summary>
        /// Gets the name of the virtual button.
        /// </summary>
        /// <returns>The name of the virtual button.</returns>
        public override string ToString()
        {
            var name = Name;
            return name;
        }
    }
}
