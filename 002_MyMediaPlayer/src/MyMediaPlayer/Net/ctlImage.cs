/*
 * Paints a single image by hand, with three settings that each trigger a redraw when changed.
 * Alignment chooses the top-left corner or the centre. Display mode chooses the image's own pixel
 * size or the largest size that fits the control without distortion. Rotation turns the image
 * clockwise in quarter turns. OnPaint works out the turned size first, then scales and places it,
 * then rotates the drawing about the centre of the area the image will take up.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MyMediaPlayer.Net
{
    /// <summary>
    /// Draws one image, placed by ImageAlignment, sized by ImageDisplayMode and turned by
    /// ImageRotateAmount.
    /// </summary>
    public class ctlImage : System.Windows.Forms.UserControl
    {
        public enum Alignment
        {
            TopLeft,
            Center
        }

        public enum DisplayMode
        {
            Normal,
            StretchedKeepAspectRatio
        }

        /// <summary>
        /// Clockwise quarter turns; Rotate360 leaves the image as it is.
        /// </summary>
        public enum RotateAmount
        {
            Rotate90,
            Rotate180,
            Rotate270,
            Rotate360
        }

        protected Image img;
        protected Alignment align = Alignment.TopLeft;
        protected DisplayMode mode = DisplayMode.Normal;
        /// <summary>
        /// The default of Rotate360 draws the image unturned.
        /// </summary>
        protected RotateAmount rotate = RotateAmount.Rotate360;

        /// <summary>
        /// The control draws everything itself with double buffering, and redraws whenever it is
        /// resized so that a stretched image follows the new size.
        /// </summary>
        public ctlImage()
        {
            this.SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
        }

        public Image Image
        {
            get
            {
                return img;
            }
            set
            {
                img = value;
                Invalidate();
            }
        }

        public Alignment ImageAlignment
        {
            get
            {
                return align;
            }
            set
            {
                align = value;
                Invalidate();
            }
        }

        public DisplayMode ImageDisplayMode
        {
            get
            {
                return mode;
            }
            set
            {
                mode = value;
                Invalidate();
            }
        }

        public RotateAmount ImageRotateAmount
        {
            get
            {
                return rotate;
            }
            set
            {
                rotate = value;
                Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // With no image, only the base background is drawn.
            if (img == null)
                return;

            // A quarter turn swaps the width and height the image takes up.
            bool bQuarterTurn = (rotate == RotateAmount.Rotate90 || rotate == RotateAmount.Rotate270);
            SizeF size = bQuarterTurn ? new SizeF(img.Height, img.Width) : new SizeF(img.Width, img.Height);
            Rectangle rcClient = this.ClientRectangle;
            if (mode == DisplayMode.StretchedKeepAspectRatio)
            {
                // Takes the smaller of the two ratios so that both sides fit. For example, a 200
                // by 100 client and a 400 by 100 image give min(0.5, 1) = 0.5, which yields 200 by
                // 50. In Normal mode the image keeps its pixel size and may run past the client
                // edges.
                float fScale = Math.Min(rcClient.Width / size.Width, rcClient.Height / size.Height);
                size = new SizeF(size.Width * fScale, size.Height * fScale);
            }

            PointF ptTopLeft = PointF.Empty;
            // In the example above, centring gives ((200 − 200) / 2, (100 − 50) / 2) = (0, 25).
            // TopLeft keeps (0, 0).
            if (align == Alignment.Center)
                ptTopLeft = new PointF((rcClient.Width - size.Width) / 2, (rcClient.Height - size.Height) / 2);

            // Turned about the centre of the area it takes up, then drawn unturned around it.
            e.Graphics.TranslateTransform(ptTopLeft.X + size.Width / 2, ptTopLeft.Y + size.Height / 2);
            // The enum values 0 to 3, plus one, give 1 to 4 quarter turns, so Rotate90 is 90
            // degrees and Rotate360 is a full turn that changes nothing. This depends on the order
            // in which the enum members are declared.
            e.Graphics.RotateTransform(90 * ((int)rotate + 1));
            // Swaps the size back to the image's own orientation before drawing. For example, a
            // 100 by 50 image at Rotate90 takes a 50 by 100 box: it is drawn as 100 by 50 about
            // the box's centre, and the 90 degree turn makes it fill the box.
            if (bQuarterTurn)
                size = new SizeF(size.Height, size.Width);
            e.Graphics.DrawImage(img, -size.Width / 2, -size.Height / 2, size.Width, size.Height);
        }
    }
}
