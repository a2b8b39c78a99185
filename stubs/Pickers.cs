// Stand-ins for the device's DatePickerControl and TimePickerControl libraries, built on Windows
// Forms' own DateTimePicker. Only the members the program calls.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace DatePickerControl
{
    public enum DatePickerFormat { Custom = 8 }

    public class DatePicker : DateTimePicker
    {
        public new DatePickerFormat Format
        {
            get { return (DatePickerFormat)base.Format; }
            set { base.Format = (DateTimePickerFormat)value; }
        }
        // Texts of the device's drop-down calendar; the desktop calendar has its own.
        public string DaysOfWeek { get; set; }
        public string Today { get; set; }
    }
}

namespace TimePickerControl
{
    public class TimePicker : DateTimePicker
    {
        public TimePicker()
        {
            base.Format = DateTimePickerFormat.Custom;
            CustomFormat = "hh:mm tt";
            ShowUpDown = true;
        }
        public Color ButtonBackColor { get; set; }
        public Color ButtonForeColor { get; set; }
        public int ComboWidth { get; set; }

        // The Time handed out is tied to the picker: setting its parts changes what the picker shows.
        public Time Time
        {
            get { Time t = Time.From(Value); t.owner = this; return t; }
            set { Value = value.ToDateTime(); }
        }
    }

    public class Time
    {
        int hours = 12, minutes;
        bool am = true;
        internal TimePicker owner;

        public int Hours { get { return hours; } set { hours = value; Changed(); } }
        public int Minutes { get { return minutes; } set { minutes = value; Changed(); } }
        public bool AM { get { return am; } set { am = value; Changed(); } }

        public static Time Now { get { return From(DateTime.Now); } }

        internal static Time From(DateTime d)
        {
            Time t = new Time();
            t.hours = d.Hour % 12 == 0 ? 12 : d.Hour % 12;
            t.minutes = d.Minute;
            t.am = d.Hour < 12;
            return t;
        }

        internal DateTime ToDateTime()
        {
            return DateTime.Today.AddHours(hours % 12 + (am ? 0 : 12)).AddMinutes(minutes);
        }

        void Changed()
        {
            if (owner != null) owner.Value = ToDateTime();
        }

        public override string ToString()
        {
            return ToDateTime().ToString("hh:mm tt", CultureInfo.InvariantCulture);
        }
    }
}
