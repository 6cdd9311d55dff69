// Stand-in for the commercial control suite's types used by this project: the integer and date inputs.
using System;
using System.Drawing;
using System.Windows.Forms;
using DevComponents.DotNetBar;

namespace DevComponents.Editors
{
    /// <summary>An up-down box of whole numbers.</summary>
    public class IntegerInput : NumericUpDown
    {
        public IntegerInput()
        {
            Minimum = int.MinValue;
            Maximum = int.MaxValue;
        }

        /// <summary>The number shown, including what the user has just typed.</summary>
        public new int Value
        {
            get
            {
                ValidateEditText();
                return (int)base.Value;
            }
            set { base.Value = value; }
        }
    }
}

namespace DevComponents.Editors.DateTimeAdv
{
    /// <summary>Drop-down button settings; only kept, the picker has its own button.</summary>
    public class InputButton
    {
        public eShortcut Shortcut { get; set; }
        public bool Visible { get; set; }
    }

    /// <summary>Calendar settings; only kept, the picker has its own calendar.</summary>
    public class CalendarSettings
    {
        private readonly ElementStyle backgroundStyle = new ElementStyle();
        private readonly ElementStyle commandsBackgroundStyle = new ElementStyle();
        private readonly ElementStyle navigationBackgroundStyle = new ElementStyle();

        public ElementStyle BackgroundStyle { get { return backgroundStyle; } }
        public ElementStyle CommandsBackgroundStyle { get { return commandsBackgroundStyle; } }
        public ElementStyle NavigationBackgroundStyle { get { return navigationBackgroundStyle; } }
        public DateTime[] AnnuallyMarkedDates { get; set; }
        public DateTime[] MarkedDates { get; set; }
        public DateTime[] MonthlyMarkedDates { get; set; }
        public DayOfWeek[] WeeklyMarkedDays { get; set; }
        public Size CalendarDimensions { get; set; }
        public bool ClearButtonVisible { get; set; }
        public bool TodayButtonVisible { get; set; }
        public DateTime DisplayMonth { get; set; }
        public DayOfWeek FirstDayOfWeek { get; set; }
    }

    /// <summary>
    /// A date picker that can be empty: its check box cleared means no date. A date on or before
    /// 1 January 1900 (the "no date" value of the callers) leaves it empty.
    /// </summary>
    public class DateTimeInput : DateTimePicker
    {
        private static readonly DateTime NoDate = new DateTime(1900, 1, 1);
        private readonly ElementStyle backgroundStyle = new ElementStyle();
        private readonly InputButton buttonDropDown = new InputButton();
        private readonly CalendarSettings monthCalendar = new CalendarSettings();

        public DateTimeInput()
        {
            ShowCheckBox = true;
            Checked = false;
        }

        public new DateTime Value
        {
            get { return base.Value; }
            set
            {
                if (value > NoDate)
                    base.Value = value;
                Checked = value > NoDate;
            }
        }

        public bool IsEmpty
        {
            get { return !Checked; }
        }

        public new eDateTimePickerFormat Format
        {
            get { return (eDateTimePickerFormat)base.Format; }
            set { base.Format = (DateTimePickerFormat)value; }
        }

        public ElementStyle BackgroundStyle { get { return backgroundStyle; } }
        public InputButton ButtonDropDown { get { return buttonDropDown; } }
        public CalendarSettings MonthCalendar { get { return monthCalendar; } }
        public bool IsPopupCalendarOpen { get; set; }
        public eDotNetBarStyle Style { get; set; }
    }
}
