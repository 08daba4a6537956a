// Stand-in for the MRG.Controls.UI LoadingCircle spinner control, which cannot be had on this
// machine: a small working control that draws NumberSpoke spokes between InnerCircleRadius and
// OuterCircleRadius and turns them every RotationSpeed milliseconds while Active.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace MRG.Controls.UI
{
	public class LoadingCircle : Control
	{
		public enum StylePresets { Firefox }

		private readonly Timer timer = new Timer();
		private int spoke;

		public LoadingCircle()
		{
			SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.SupportsTransparentBackColor, true);
			Color = Color.DarkGray;
			NumberSpoke = 12; SpokeThickness = 2; InnerCircleRadius = 5; OuterCircleRadius = 11;
			RotationSpeed = 80;
			timer.Tick += delegate { spoke = (spoke + 1) % Math.Max(1, NumberSpoke); Invalidate(); };
		}

		public Color Color { get; set; }
		public int InnerCircleRadius { get; set; }
		public int OuterCircleRadius { get; set; }
		public int NumberSpoke { get; set; }
		public int SpokeThickness { get; set; }

		public int RotationSpeed
		{
			get { return timer.Interval; }
			set { timer.Interval = Math.Max(1, value); }
		}

		public bool Active
		{
			get { return timer.Enabled; }
			set { timer.Enabled = value; Invalidate(); }
		}

		/// <summary>Sets the sizes of the look: Firefox is a small circle of 9 thick spokes.</summary>
		public StylePresets StylePreset
		{
			set
			{
				NumberSpoke = 9; SpokeThickness = 4; InnerCircleRadius = 6; OuterCircleRadius = 7; RotationSpeed = 80;
				Invalidate();
			}
		}

		/// <summary>The spoke at the turning position is drawn darkest, the ones behind it fade.</summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			if (NumberSpoke <= 0) return;
			e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
			PointF centre = new PointF(Width / 2f, Height / 2f);
			for (int i = 0; i < NumberSpoke; i++)
			{
				double angle = 2 * Math.PI * ((spoke - i + NumberSpoke) % NumberSpoke) / NumberSpoke;
				int alpha = Active ? 255 - 200 * i / NumberSpoke : 60;
				using (Pen pen = new Pen(Color.FromArgb(alpha, Color), SpokeThickness))
				{
					pen.StartCap = pen.EndCap = LineCap.Round;
					e.Graphics.DrawLine(pen,
						centre.X + (float)(InnerCircleRadius * Math.Cos(angle)), centre.Y + (float)(InnerCircleRadius * Math.Sin(angle)),
						centre.X + (float)(OuterCircleRadius * Math.Cos(angle)), centre.Y + (float)(OuterCircleRadius * Math.Sin(angle)));
				}
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing) timer.Dispose();
			base.Dispose(disposing);
		}
	}
}
