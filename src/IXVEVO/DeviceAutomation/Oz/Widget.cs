/*
 * Holds one control-panel element, built either from explicit values or by parsing a device
 * property set. Parsing takes the id from WidgetID, maps the type by enum name and the state by a
 * WidgetStateAttribute match, builds display text from title or string content entries, and reads
 * an optional BoundingBox.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;

namespace IXVEVO.DeviceAutomation.Oz
{
    public sealed class Widget
    {
        public WidgetProperties Properties { get; }

        public int Id { get; }

        public WidgetType WidgetType { get; }

        public WidgetState State { get; }

        public Coordinate Location { get; }

        public Size Size { get; }

        public string Text { get; }

        public Widget(int id, WidgetType type, WidgetState state, Coordinate location, Size size, string text)
        {
            this.Id = id;
            this.WidgetType = type;
            this.State = state;
            this.Location = location;
            this.Size = size;
            this.Text = text;
        }

        internal Widget(WidgetProperties properties)
        {
            Properties = properties ?? throw new ArgumentNullException("properties");
            Id = Convert.ToInt32(properties["WidgetID"], CultureInfo.InvariantCulture);
            WidgetType = ParseType(properties["WidgetType"]);
            State = ParseState(properties["WidgetState"]);
            // Must come after the Properties and WidgetType assignments, because BuildText reads
            // both.
            Text = BuildText();
#pragma warning disable 618
            // BoundingBox is optional; without it Location and Size keep their default values.
            if (properties.Contains("BoundingBox"))
            {
                // Expected as two x:y pairs, e.g. "10:20,110:60", which gives a top-left of (10,
                // 20) and a second coordinate (110, 60) that is passed to Size along with it.
                string[] rectParts = properties["BoundingBox"].Split(',');
                Coordinate topLeft = ParseCoordinate(rectParts[0]);
                Coordinate size = ParseCoordinate(rectParts[1]);
                Location = topLeft;
                Size = new Size(topLeft, size);
            }
#pragma warning restore 618
        }

        private static WidgetType ParseType(string widgetType)
        {
            try
            {
                return (WidgetType)Enum.Parse(typeof(WidgetType), widgetType);
            }
            catch (ArgumentException) // thrown when the widget type isn't declared in the enum
            {
                return WidgetType.Unknown;
            }
        }

        private static WidgetState ParseState(string state)
        {
            // Scans the enum's fields and returns the first one whose WidgetStateAttribute reports
            // equality with the raw state string; fields without the attribute are skipped.
            foreach (System.Reflection.FieldInfo field in typeof(WidgetState).GetFields())
            {
                if(field.GetCustomAttribute<WidgetStateAttribute>()?.Equals(state) ?? false)
                {
                    return (WidgetState)Enum.Parse(typeof(WidgetState), field.Name);
                }
            }
            return WidgetState.Unknown;
        }

        private static Coordinate ParseCoordinate(string coordinate)
        {
            string[] coordinateParts = coordinate.Split(':');
            // Anything other than exactly one colon yields a default Coordinate. Spaces are
            // trimmed, so " 10 : 20 " gives (10, 20). y is parsed as 16-bit, so values above 32767
            // throw.
            if(coordinateParts.Length == 2) 
            {
                int x = Convert.ToInt32(coordinateParts[0].Trim(), CultureInfo.InvariantCulture);
                short y = Convert.ToInt16(coordinateParts[1].Trim(), CultureInfo.InvariantCulture);
                return new Coordinate(x, y);
            }
            return new Coordinate();
        }

        private string BuildText()
        {
            // A service button combines its title and first string content, so "A" and "B" give
            // "A: B".
            if(WidgetType == WidgetType.ServiceButton)
            {
                return Properties["Title"] + ": " + Properties["StringContent1"];
            }

            System.Collections.Generic.IEnumerable<string> elements;

            // Otherwise all Title entries are joined with "; ", falling back to the StringContent
            // entries, and the result is null when neither exists.
            elements = Properties.GetPropertyArray("Title");
            if (elements.Any())
            {
                return string.Join("; ", elements);
            }

            elements = Properties.GetPropertyArray("StringContent");
            if (elements.Any())
            {
                return string.Join("; ", elements);
            }

            return null;
        }
        
        public override string ToString()
        {
            // Service buttons show only their title; other widgets show their text, or their id
            // when the text is null or empty, e.g. the type followed by 12.
            if(WidgetType == WidgetType.ServiceButton)
            {
                return string.Format("{0} \"{1}\"", WidgetType, Properties["Title"]);
            }

            if(!string.IsNullOrEmpty(Text))
            {
                return string.Format("{0} \"{1}\"", WidgetType, Text);
            }

            return string.Format("{0} {1}", WidgetType, Id);
        }
    }
}
