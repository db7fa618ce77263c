/*
 * A Windows Forms control that draws a progress bar from two embedded PNG images, with the filled
 * part as wide as the value's share of the Minimum to Maximum range and a centred percent label.
 * When Minimum equals Maximum, which is the state of a new control, it switches to an animated
 * marquee: the timer shifts an offset and OnPaint fills slanted stripes across the whole bar. The
 * value, minimum and maximum setters recompute the fill rectangle by calling OnResize, then
 * Invalidate. The timer is started and stopped from those setters, OnVisibleChanged and OnPaint.
 * Bitmaps and brushes are created on first paint and released in Dispose.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;

namespace GBasicCS
{
	[ToolboxBitmap(typeof(ProgressBar))]
	public class StylishProgressBar : UserControl
	{
		#region Private & Internal Members

		//Ensure that the value of both many times will be higur than this steps
		private const int _cStep = 2;
		/// <summary>
		/// Loaded from the embedded resource on the first background paint that gets past the early
		/// returns, and kept until Dispose.
		/// </summary>
		private Bitmap _backgroundImage;
		private Bitmap _foregroundImage;
		/// <summary>
		/// Stripe colour for marquee mode, created on the first marquee paint.
		/// </summary>
		private SolidBrush _brushCandy;
		/// <summary>
		/// Dark text brush, used only when the percentage is above one half.
		/// </summary>
		private SolidBrush _brushPercent;

		/// <summary>
		/// Horizontal shift of the marquee stripes in pixels. It grows by _cStep each tick and
		/// wraps at twice the height, which is the stripe spacing, so the pattern loops without a
		/// jump.
		/// </summary>
		private int _offsetFromTimer;
		//percent
		private int _progressPercent;

		#endregion

		public StylishProgressBar()
		{
			// User painting with optimized double buffering keeps the timer-driven repaints from
			// flickering, and ResizeRedraw repaints the whole control on every resize.
			SetStyle(ControlStyles.Opaque, false);
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.ResizeRedraw, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
			UpdateStyles();

			InitializeComponent();

			// Minimum and Maximum both start at 0, so the control begins in marquee mode with a
			// full-width rectangle. OnResize keeps it full width until a real range is set.
			_progressRectangle = ClientRectangle;
		}

		#region Proprieta

		[DefaultValue(typeof (Font), "Tahoma; 8,25pt")]
		public override Font Font
		{
			get { return base.Font; }
			set { base.Font = value; }
		}

		[DefaultValue(typeof(Cursors), "AppStarting")]
		public override Cursor Cursor
		{
			get { return base.Cursor; }
			set { base.Cursor = value; }
		}

		private int _progressValue = 0;
		[DefaultValue(0)]
		public int ProgressValue
		{
			get { return _progressValue; }
			set
			{
				// The value is clamped into the range only after this inequality test. Example:
				// with range 0 to 100, setting 150 stores 100.
				if (ProgressValue != value)
				{
					if (value > ProgressMaximum)
					{
						value = ProgressMaximum;
					}
					else if (value < ProgressMinimum)
					{
						value = ProgressMinimum;
					}
					_progressValue = value;
					// The percentage is measured over the span from ProgressMinimum to ProgressMaximum
					// and truncated, and is 0 when there is no span.
					// Example: value 30 with range 0 to 120 gives 25.
					_progressPercent = _progressMaximum > _progressMinimum
						? (int)((double)(_progressValue - _progressMinimum) / (_progressMaximum - _progressMinimum) * 100.0)
						: 0;
					// OnResize is called here only to rebuild _progressRectangle from the new
					// value, not because the size changed.
					OnResize(EventArgs.Empty);
					Invalidate();
				}
			}
		}

		private int _progressMinimum = 0;
		[DefaultValue(0)]
		public int ProgressMinimum 
		{ 
			get { return _progressMinimum;} 
			set
			{
				// Raising the minimum above the maximum drags the maximum up with it, so the range
				// never inverts. The nested ProgressMaximum set runs its own resize, timer and
				// invalidate steps.
				if (ProgressMinimum == value) return;
				_progressMinimum = value;
				if (ProgressMaximum < ProgressMinimum)
				{
					ProgressMaximum = ProgressMinimum;
				}
				this.OnResize(EventArgs.Empty);
				
				// Equal bounds mean marquee mode. The timer runs only then, and only while
				// visible. Distinct bounds stop it.
				if (ProgressMinimum != ProgressMaximum)
				{
					timer.Stop();
				}
				else if (Visible)
				{
					timer.Start();
				}
				Invalidate();
			}
		}

		/// <summary>
		/// Defaults to 0 like the minimum, so a fresh control has equal bounds.
		/// </summary>
		private int _progressMaximum;
		[DefaultValue(0)]
		public int ProgressMaximum
		{ 
			get { return _progressMaximum;}
			set
			{
				if (ProgressMaximum != value)
				{
					_progressMaximum = value;
					if (ProgressMinimum > ProgressMaximum)
					{
						ProgressMinimum = ProgressMaximum;
					}
					this.OnResize(EventArgs.Empty);
					
					if (ProgressMinimum != ProgressMaximum)
					{
						timer.Stop();
					}
					else if (Visible)
					{
						timer.Start();
					}
					Invalidate();
				}
			}
		}

		#endregion Proprieta

		#region Eventi
		protected override void OnVisibleChanged(EventArgs e)
		{
			base.OnVisibleChanged(e);
			// The animation never runs in the designer or while hidden. Hiding the control, or any
			// change of visibility outside marquee mode, stops the timer.
			if (!DesignMode && Visible && ProgressMinimum == ProgressMaximum)
			{
				timer.Start();
			}
			else
			{
				timer.Stop();
			}
		}

		/// <summary>
		/// Area covered by the foreground image: the whole client area in marquee mode, otherwise a
		/// left-aligned strip sized by the value.
		/// </summary>
		private Rectangle _progressRectangle = Rectangle.Empty;

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			_progressRectangle = ClientRectangle;
			if (ProgressMaximum > ProgressMinimum)
			{
				// Multiplying before dividing keeps integer precision. Example: width 150, range 0
				// to 100 and value 30 give 150*30/100 = 45 pixels.
				_progressRectangle =
					new Rectangle(ClientRectangle.X,
					              ClientRectangle.Y,
					              ClientRectangle.Width*(ProgressValue - ProgressMinimum)/(ProgressMaximum - ProgressMinimum),
					              ClientRectangle.Height);
			}
		}

		protected override void OnPaintBackground(PaintEventArgs e)
		{
			e.Graphics.CompositingQuality = CompositingQuality.GammaCorrected;
			e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
			e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
			e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
			e.Graphics.TextContrast = 0;
			base.OnPaintBackground(e);
			// In the designer, or while disposing or hidden, only the base background is painted.
			if (Disposing || IsDisposed || !Visible || DesignMode) return;

			// The background image is skipped in three cases: at zero size, in marquee mode, and
			// when the bar is full. In the last two the foreground covers the whole client area.
			if (Width == 0 || Height == 0 || ProgressMinimum == ProgressMaximum || ProgressValue == ProgressMaximum)
				return;

			if (_backgroundImage == null)
			{
				_backgroundImage = GetEmbeddedBitmap("ProgressBarBackground.png");
			}
			e.Graphics.Clear(BackColor);
			// The corner of _cStep by _cStep+1 pixels (2 by 3) is copied unscaled and the rest of
			// the image is stretched to fit.
			DrawSourceImageToRectangle(e.Graphics, _backgroundImage, new Size(_cStep, _cStep + 1), ClientRectangle);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			e.Graphics.CompositingQuality = CompositingQuality.GammaCorrected;
			e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
			e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
			e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
			e.Graphics.TextContrast = 0;
			base.OnPaint(e);
			if (Disposing || IsDisposed || !Visible || DesignMode) return;

			// In determinate mode a value at the minimum gives a zero-width fill, so nothing is
			// drawn. In marquee mode the rectangle is full width and is always drawn.
			if (Width == 0 || Height == 0 || _progressRectangle == Rectangle.Empty ||
				(ProgressMinimum != ProgressMaximum && ProgressValue == ProgressMinimum))
				return;

			if (_foregroundImage == null)
			{
				_foregroundImage = GetEmbeddedBitmap("ProgressBarForeground.png");
			}
			DrawSourceImageToRectangle(e.Graphics, _foregroundImage, new Size(_cStep, _cStep + 1), _progressRectangle);

			// A zero percentage leaves out the label, so 0% is never printed.
			if (_progressPercent != 0)
			{
				UpdatePercent(e.Graphics);
			}

			// Painting in determinate mode ends after the label. The timer is stopped here too, so
			// a running timer cannot keep repainting outside marquee mode.
			if(ProgressMinimum != ProgressMaximum)
			{
				timer.Stop();
				return;
			}

			if (_brushCandy == null)
			{
				_brushCandy = new SolidBrush(Color.FromArgb(178, 149, 34));
			}
			// A marquee paint also restarts a stopped timer while the control is visible.
			if (!timer.Enabled && Visible)
				timer.Start();

			// The clip is inset by one pixel on each side, so stripes stay inside the fill
			// rectangle's edge. The previous clip is restored after the loop.
			Region oldClip = e.Graphics.Clip;
			using (Region newClip = new Region(new Rectangle(
			                                   	_progressRectangle.X + 1, _progressRectangle.Y + 1, _progressRectangle.Width - 2,
			                                   	_progressRectangle.Height - 2)))
			{
				e.Graphics.Clip = newClip;
				// Starting at -1 puts one stripe left of the bar, so the left edge stays covered
				// as the offset shifts stripes right. Example: width 150 and height 20 give
				// 150/20/2+1 = 4, so i runs from -1 to 3, making five stripes 40 pixels apart.
				for (int i = -1; (i < _progressRectangle.Width/_progressRectangle.Height/2 + 1); ++i)
				{
					int deltaOfTrapeze = _progressRectangle.Height*2*i + _offsetFromTimer;
					// Each stripe is a parallelogram whose top edge sits half a height to the
					// right of its bottom edge. Example: height 20 and delta 0 give a top edge
					// from 10 to 30 and a bottom edge from 0 to 20.
					Point[] points = new[]
					                 	{
					                 		new Point(_progressRectangle.X + _progressRectangle.Height/2 + deltaOfTrapeze, _progressRectangle.Y),
					                 		new Point(3*_progressRectangle.Height/2 + deltaOfTrapeze, _progressRectangle.Y),
					                 		new Point(_progressRectangle.Height + deltaOfTrapeze,
					                 		          _progressRectangle.Y + _progressRectangle.Height),
					                 		new Point(deltaOfTrapeze, _progressRectangle.Y + _progressRectangle.Height)
					                 	};
					e.Graphics.FillPolygon(_brushCandy, points);
				}
				e.Graphics.Clip = oldClip;
			}
		}

		private void timer_Tick(object sender, EventArgs e)
		{
			if (Disposing || IsDisposed || !Visible) return;

			// Example: with height 20 the offset runs 0, 2, ... 38, then back to 0.
			_offsetFromTimer = (_offsetFromTimer + _cStep)%(2*Height);
			Invalidate();
		}

	    #endregion Eventi

        #region Metodi supporto


        /// <summary>
        /// The label is centred on the whole control, not on the fill, using the measured string
        /// size.
        /// </summary>
        private void UpdatePercent(Graphics graphics)
	    {
	        if (graphics == null)
	        {
	            return;
	        }

            graphics.CompositingQuality = CompositingQuality.GammaCorrected;
            graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
            graphics.TextContrast = 0;

	        // Integer percent becomes a fraction because the "P0" format multiplies by 100.
	        // Example: 25 becomes 0.25, then "25%" or "25 %" depending on the current culture.
	        double percent = (double) _progressPercent/100;

	        string text = percent.ToString("P0");

            // Above one half, the fill lies under the centre of the control, so dark text is used
            // on it. Otherwise white text is drawn.
            if (percent > 0.5)
            {
                if (_brushPercent == null)
                {
                    _brushPercent = new SolidBrush(Color.FromArgb(56, 60, 62));
                }
                // draw black text
                graphics.DrawString(text, Font, _brushPercent,
                    new PointF(
                        Width / 2 - graphics.MeasureString(text, Font).Width / 2,
                        Height / 2 - graphics.MeasureString(text, Font).Height / 2));
            }
            else
            {
                // draw white text
                graphics.DrawString(text, Font, Brushes.White,
                    new PointF(
                        Width / 2 - graphics.MeasureString(text, Font).Width / 2,
                        Height / 2 - graphics.MeasureString(text, Font).Height / 2));
            }
        }

		private static Bitmap GetEmbeddedBitmap(string name)
		{
			// The full resource name becomes the class's namespace plus ".Resources." plus the
			// file name, for example GBasicCS.Resources.ProgressBarBackground.png.
			name = "Resources." + name;
			var asm = System.Reflection.Assembly.GetExecutingAssembly();

			// Note: Case is significant
			// A bitmap read from a stream needs that stream as long as it lives, so the one returned is a copy.
			using (var s = asm.GetManifestResourceStream(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Namespace + '.' + name))
			using (var b = new Bitmap(s))
			{
				return new Bitmap(b);
			}
		}

		/// <summary>
		/// Draws the <param name="sourceImage"/> within the given <param name="destinationRectangle"/>.
		/// </summary>
		/// <param name="graphics">Graphics within which to draw.</param>
		/// <param name="sourceImage">Source image for <param name="destinationRectangle"/>.</param>
		/// <param name="topLeftCornerSize">Size of the top-left corner of <param name="sourceImage"/> that remains fixed.</param>
		/// <param name="destinationRectangle">Location and size on <param name="graphics"/> to draw <param name="sourceImage"/>.</param>
		public static void DrawSourceImageToRectangle(Graphics graphics, Image sourceImage, Size topLeftCornerSize,
		                                              Rectangle destinationRectangle)
		{
			// The source and destination are each split into five rows of three pieces. Rows have
			// the corner height, then half the height left after four corner heights, then two
			// corner heights, then that half plus any odd pixel, then the corner height. Columns
			// have the corner width, the stretched middle, then the rest. Example: with a 2 by 3
			// corner and a destination 45 by 20, row heights are 3, 4, 6, 4, 3 and column widths
			// are 2, 41, 2.
			graphics.CompositingQuality = CompositingQuality.GammaCorrected;
			graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
			graphics.TextContrast = 0;

			// Top-left corner.
			int srcX = 0, srcY = 0, srcW = topLeftCornerSize.Width, srcH = topLeftCornerSize.Height;
			int dstX = destinationRectangle.X, dstY = destinationRectangle.Y, dstW = srcW, dstH = srcH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Top middle.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - 2*srcW;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - 2*dstW;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Top-right corner.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - srcX;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			// The right column takes whatever width remains, so the three column widths always add
			// up to the destination edge.
			dstW = destinationRectangle.Width - dstX;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			#region Less Important

			// Left center.
			srcX = 0;
			srcY = srcY + srcH;
			srcW = topLeftCornerSize.Width;
			srcH = (sourceImage.Height - 4*topLeftCornerSize.Height)/2;
			dstX = destinationRectangle.X;
			dstY = dstY + dstH;
			dstW = topLeftCornerSize.Width;
			dstH = (destinationRectangle.Height - 4*dstH)/2;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Center.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - 2*srcW;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - 2*dstW;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Right center.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - srcX;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - dstX;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Middle-left band.
			srcX = 0;
			srcY = srcY + srcH;
			srcW = topLeftCornerSize.Width;
			srcH = 2*topLeftCornerSize.Height;
			dstX = destinationRectangle.X;
			dstY = dstY + dstH;
			dstW = topLeftCornerSize.Width;
			dstH = 2*topLeftCornerSize.Height;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Middle band.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - 2*srcW;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - 2*dstW;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Middle-right band.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - srcX;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - dstX;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Lower left center.
			srcX = 0;
			srcY = srcY + srcH;
			srcW = topLeftCornerSize.Width;
			// The modulo adds back the pixel lost by halving an odd height. Example: height 21
			// gives (21-12)/2 = 4, plus 1 = 5, so the rows are 3, 4, 6, 5, 3, which add up to 21.
			srcH = ((sourceImage.Height - 4*topLeftCornerSize.Height)/2) + sourceImage.Height%2;
			dstX = destinationRectangle.X;
			dstY = dstY + dstH;
			dstW = topLeftCornerSize.Width;
			dstH = ((destinationRectangle.Height - 4*topLeftCornerSize.Height)/2) + destinationRectangle.Height%2;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Lower center.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - 2*srcW;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - 2*dstW;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Lower right center.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - srcX;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - dstX;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Bottom-left corner.
			srcX = 0;
			srcY = srcY + srcH;
			srcW = topLeftCornerSize.Width;
			srcH = topLeftCornerSize.Height;
			dstX = destinationRectangle.X;
			dstY = dstY + dstH;
			dstW = topLeftCornerSize.Width;
			dstH = topLeftCornerSize.Height;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Bottom middle.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - 2*srcW;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - 2*dstW;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			// Bottom-right corner.
			srcX = srcX + srcW;
			srcY = srcY;
			srcW = sourceImage.Width - srcX;
			srcH = srcH;
			dstX = dstX + dstW;
			dstY = dstY;
			dstW = destinationRectangle.Width - dstX;
			dstH = dstH;
			graphics.DrawImage(sourceImage, new Rectangle(dstX, dstY, dstW, dstH), new Rectangle(srcX, srcY, srcW, srcH),
			                   GraphicsUnit.Pixel);

			#endregion Less Important
		}

		#endregion Metodi supporto

		#region Dispose

		/// <summary>
		/// The components container owns the timer, so disposing it also disposes the timer. The
		/// cached bitmaps and brushes are released only on an explicit dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
			if(!disposing)return;

			if (_backgroundImage != null)
			{
				_backgroundImage.Dispose();
				_backgroundImage = null;
			}
			if (_foregroundImage != null)
			{
				_foregroundImage.Dispose();
				_foregroundImage = null;
			}
			if (_brushCandy != null)
			{
				_brushCandy.Dispose();
				_brushCandy = null;
			}
			if (_brushPercent != null)
			{
				_brushPercent.Dispose();
				_brushPercent = null;
			}
		}

		#endregion Dispose

		#region Component Designer generated code
		
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private IContainer components;
		/// <summary>
		/// Its interval is never set, so it ticks at the WinForms default of 100 ms, moving the
		/// stripes 2 pixels per tick.
		/// </summary>
		private Timer timer;

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.timer = new System.Windows.Forms.Timer(this.components);
			this.SuspendLayout();
			// 
			// timer
			// 
			this.timer.Tick += new System.EventHandler(this.timer_Tick);
			// 
			// StylishProgressBar
			// 
			this.Cursor = System.Windows.Forms.Cursors.AppStarting;
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
												((byte)(0)));
			this.Name = "StylishProgressBar";
			this.Size = new System.Drawing.Size(150, 20);
			this.ResumeLayout(false);
		}

		#endregion
	}

}
