// Stand-in for Telerik's RadProgressBar (not served here): a plain WinForms progress bar with the
// members LinqLayer's ProgressForm calls (Value1, Maximum, ShowProgressIndicators). It paints the
// filled share of Value1 / Maximum (Value1 kept within 0..Maximum) and, when ShowProgressIndicators is on, the percentage.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Telerik.WinControls.UI
{
    public class RadProgressBar : Control
    {
        private int _value1;
        private int _maximum = 100;
        private bool _showProgressIndicators;

        public RadProgressBar()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer |
                     ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = SystemColors.Control;
            ForeColor = SystemColors.ControlText;
        }

        public int Maximum
        {
            get { return _maximum; }
            set
            {
                _maximum = Math.Max(0, value);
                if (_value1 > _maximum) _value1 = _maximum;
                Invalidate();
            }
        }

        public int Value1
        {
            get { return _value1; }
            set
            {
                _value1 = Math.Max(0, Math.Min(value, _maximum));
                Invalidate();
            }
        }

        public bool ShowProgressIndicators
        {
            get { return _showProgressIndicators; }
            set { _showProgressIndicators = value; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var bounds = ClientRectangle;
            e.Graphics.Clear(BackColor);
            double share = _maximum == 0 ? 0 : (double)_value1 / _maximum;
            var filled = new Rectangle(bounds.X, bounds.Y, (int)(bounds.Width * share), bounds.Height);
            using (var brush = new SolidBrush(SystemColors.Highlight))
                e.Graphics.FillRectangle(brush, filled);
            ControlPaint.DrawBorder(e.Graphics, bounds, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            if (_showProgressIndicators)
            {
                TextRenderer.DrawText(e.Graphics, string.Format("{0:0}%", share * 100), Font, bounds, ForeColor,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
            base.OnPaint(e);
        }
    }
}
