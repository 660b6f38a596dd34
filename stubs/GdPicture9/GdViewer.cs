// Stand-in for GdViewer of the GdPicture.NET 9 imaging SDK: a plain WinForms control (009 hosts
// it in a WindowsFormsHost) that shows the current GdPictureImaging handle or GdPicturePDF
// page, fitted to the control or at 100 %, and keeps what the callers set and read: regions
// (in document pixels and inches), the rubber-band rectangle of the drag mode, the mouse and
// zoom modes, the context menu captions. Its context menu raises ClickMenu with the item
// number; Rotate turns the shown image (the handle's own pixels) and raises Rotation.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Windows.Forms;

namespace GdPicture9
{
    public delegate void ClickMenuEventHandler(int MenuItem);

    public delegate void RotationEventHandler(RotateFlipType Rotation);

    [System.Windows.Markup.RuntimeNameProperty("Name")]
    public class GdViewer : UserControl
    {
        private sealed class Region
        {
            public int Id;
            public string Name;
            public RectangleF Box; // document pixels
            public ForegroundMixMode Mix;
            public Color Fill;
            public Color Border = Color.Red;
            public int BorderWidth = 1;
            public bool Selected;
        }

        private int _imageId;
        private GdPicturePDF _pdf;
        private Bitmap _pdfPage;
        private readonly List<Region> _regions = new List<Region>();
        private int _lastRegionId;
        private RectangleF _rect = RectangleF.Empty; // rubber band, document pixels
        private RectangleF _view = RectangleF.Empty; // shown part of the document, empty for all
        private PointF? _dragStart;
        private Point _dragScreen;
        private RectangleF _viewAtDrag;
        private readonly SortedDictionary<int, string> _menuCaptions = new SortedDictionary<int, string>();
        private readonly ContextMenuStrip _menu = new ContextMenuStrip();
        private GdPictureStatus _stat = GdPictureStatus.OK;

        public event ClickMenuEventHandler ClickMenu;

        public event RotationEventHandler Rotation;

        public GdViewer()
        {
            DoubleBuffered = true;
            BackColor = Color.Gray;
            ZoomMode = ViewerZoomMode.ZoomModeFitToViewer;
            MouseMode = ViewerMouseMode.ModeNothing;
            foreach (var kv in new Dictionary<int, string> { { 28, "Ninguno" }, { 29, "Desplazar" }, { 30, "Seleccionar área" }, { 31, "Zoom de área" } })
                _menuCaptions[kv.Key] = kv.Value;
            _menu.Opening += (s, e) => BuildMenu();
            ContextMenuStrip = _menu;
        }

        public ViewerZoomMode ZoomMode { get; set; }

        public ViewerMouseMode MouseMode { get; set; }

        public int ARGBI(int alpha, int red, int green, int blue)
        {
            return Color.FromArgb(alpha, red, green, blue).ToArgb();
        }

        #region document

        public GdPictureStatus DisplayFromGdPictureImage(int imageId)
        {
            if (ImageStore.Get(imageId) == null) return _stat = GdPictureStatus.InvalidGdPictureImage;
            CloseDocument();
            _imageId = imageId;
            Invalidate();
            return _stat = GdPictureStatus.OK;
        }

        public GdPictureStatus DisplayFromGdPicturePDF(GdPicturePDF pdf)
        {
            if (pdf == null || pdf.Document == null) return _stat = GdPictureStatus.NoDocumentLoaded;
            CloseDocument();
            _pdf = pdf;
            _pdfPage = pdf.RenderPage(Math.Max(0, pdf.CurrentPageIndex), 150);
            Invalidate();
            return _stat = GdPictureStatus.OK;
        }

        /// <summary>Stops showing the document; the image handle stays its owner's.</summary>
        public GdPictureStatus CloseDocument()
        {
            _imageId = 0;
            _pdf = null;
            if (_pdfPage != null) _pdfPage.Dispose();
            _pdfPage = null;
            _view = RectangleF.Empty;
            _rect = RectangleF.Empty;
            Invalidate();
            return _stat = GdPictureStatus.OK;
        }

        public GdPictureStatus Clear()
        {
            return CloseDocument();
        }

        /// <summary>Repaints (a shown PDF page is drawn again from the document).</summary>
        public void Redraw()
        {
            if (_pdf != null && _pdf.Document != null)
            {
                if (_pdfPage != null) _pdfPage.Dispose();
                _pdfPage = _pdf.RenderPage(Math.Max(0, _pdf.CurrentPageIndex), 150);
            }
            Invalidate();
        }

        private Bitmap Document
        {
            get
            {
                if (_imageId != 0)
                {
                    ImageEntry e = ImageStore.Get(_imageId);
                    return e == null ? null : e.Bitmap;
                }
                return _pdfPage;
            }
        }

        private float DpiX
        {
            get { Bitmap b = Document; return b == null || b.HorizontalResolution <= 0 ? 96 : b.HorizontalResolution; }
        }

        private float DpiY
        {
            get { Bitmap b = Document; return b == null || b.VerticalResolution <= 0 ? 96 : b.VerticalResolution; }
        }

        /// <summary>Turns the shown image (its handle's pixels) and raises Rotation.</summary>
        public GdPictureStatus Rotate(RotateFlipType rotation)
        {
            if (_imageId != 0)
            {
                GdPictureImaging imaging = new GdPictureImaging();
                _stat = imaging.Rotate(_imageId, rotation);
            }
            else if (_pdfPage != null)
            {
                Bitmap turned = Pixels.Write(GdPictureImaging.RotateFlip(Pixels.Read(_pdfPage), rotation), PixKind.Color24);
                _pdfPage.Dispose();
                _pdfPage = turned;
                _stat = GdPictureStatus.OK;
            }
            else _stat = GdPictureStatus.NoDocumentLoaded;
            Invalidate();
            if (_stat == GdPictureStatus.OK && Rotation != null) Rotation(rotation);
            return _stat;
        }

        public GdPictureStatus SaveDocumentToJPEG(string filePath, int quality)
        {
            Bitmap b = Document;
            if (b == null) return _stat = GdPictureStatus.NoDocumentLoaded;
            GdPictureImaging imaging = new GdPictureImaging();
            int id = imaging.CreateGdPictureImageFromBitmap(b);
            try
            {
                return _stat = id == 0 ? imaging.GetStat() : imaging.SaveAsJPEG(id, filePath, quality);
            }
            finally
            {
                if (id != 0) imaging.ReleaseGdPictureImage(id);
            }
        }

        public GdPictureStatus SaveDocumentToPDF(string filePath)
        {
            if (_pdf != null) return _stat = _pdf.SaveToFile(filePath);
            if (_imageId == 0) return _stat = GdPictureStatus.NoDocumentLoaded;
            return _stat = new GdPictureImaging().SaveAsPDF(_imageId, filePath, false, "", "", "", "", "");
        }

        #endregion

        #region regions

        public int AddRegion(string name, int left, int top, int width, int height, ForegroundMixMode mixMode, int color)
        {
            Region r = new Region { Id = ++_lastRegionId, Name = name, Box = new RectangleF(left, top, width, height), Mix = mixMode, Fill = Color.FromArgb(color) };
            _regions.Add(r);
            Invalidate();
            _stat = GdPictureStatus.OK;
            return r.Id;
        }

        public int AddRegionInches(string name, float left, float top, float width, float height, ForegroundMixMode mixMode, int color)
        {
            Region r = new Region
            {
                Id = ++_lastRegionId, Name = name, Mix = mixMode, Fill = Color.FromArgb(color),
                Box = new RectangleF(left * DpiX, top * DpiY, width * DpiX, height * DpiY)
            };
            _regions.Add(r);
            Invalidate();
            _stat = GdPictureStatus.OK;
            return r.Id;
        }

        public int RegionCount()
        {
            return _regions.Count;
        }

        /// <summary>Id of the region at the position (1 to the count); 0 when there is none.</summary>
        public int GetRegionID(int regionNo)
        {
            return regionNo >= 1 && regionNo <= _regions.Count ? _regions[regionNo - 1].Id : 0;
        }

        private Region Find(int regionId)
        {
            Region r = _regions.FirstOrDefault(x => x.Id == regionId);
            _stat = r == null ? GdPictureStatus.InvalidParameter : GdPictureStatus.OK;
            return r;
        }

        public GdPictureStatus SetRegionBorderColor(int regionId, int color)
        {
            Region r = Find(regionId);
            if (r != null) { r.Border = Color.FromArgb(color); Invalidate(); }
            return _stat;
        }

        public GdPictureStatus SetRegionBorderWidth(int regionId, int width)
        {
            Region r = Find(regionId);
            if (r != null) { r.BorderWidth = Math.Max(0, width); Invalidate(); }
            return _stat;
        }

        public GdPictureStatus SetRegionSelected(int regionId, bool selected)
        {
            Region r = Find(regionId);
            if (r != null) { r.Selected = selected; Invalidate(); }
            return _stat;
        }

        public bool GetRegionSelected(int regionId)
        {
            Region r = Find(regionId);
            return r != null && r.Selected;
        }

        public GdPictureStatus RemoveRegionByID(int regionId)
        {
            Region r = Find(regionId);
            if (r != null) { _regions.Remove(r); Invalidate(); }
            return _stat;
        }

        public GdPictureStatus RemoveAllRegions()
        {
            _regions.Clear();
            Invalidate();
            return _stat = GdPictureStatus.OK;
        }

        public double GetRegionLeft(int regionId) { Region r = Find(regionId); return r == null ? 0 : r.Box.X / DpiX; }

        public double GetRegionTop(int regionId) { Region r = Find(regionId); return r == null ? 0 : r.Box.Y / DpiY; }

        public double GetRegionWidth(int regionId) { Region r = Find(regionId); return r == null ? 0 : r.Box.Width / DpiX; }

        public double GetRegionHeight(int regionId) { Region r = Find(regionId); return r == null ? 0 : r.Box.Height / DpiY; }

        public int GetRegionLeftPixels(int regionId) { Region r = Find(regionId); return r == null ? 0 : (int)Math.Round(r.Box.X); }

        public int GetRegionTopPixels(int regionId) { Region r = Find(regionId); return r == null ? 0 : (int)Math.Round(r.Box.Y); }

        public int GetRegionWidthPixels(int regionId) { Region r = Find(regionId); return r == null ? 0 : (int)Math.Round(r.Box.Width); }

        public int GetRegionHeightPixels(int regionId) { Region r = Find(regionId); return r == null ? 0 : (int)Math.Round(r.Box.Height); }

        #endregion

        #region rubber-band rectangle

        public bool IsRect()
        {
            return _rect.Width > 0 && _rect.Height > 0;
        }

        public void ClearRect()
        {
            _rect = RectangleF.Empty;
            Invalidate();
        }

        public void GetRectCoordinatesOnDocumentInches(ref double left, ref double top, ref double width, ref double height)
        {
            left = _rect.X / DpiX;
            top = _rect.Y / DpiY;
            width = _rect.Width / DpiX;
            height = _rect.Height / DpiY;
        }

        #endregion

        #region menu

        public void SetItemMenuCaption(int menuItem, string caption)
        {
            _menuCaptions[menuItem] = caption ?? "";
        }

        private void BuildMenu()
        {
            _menu.Items.Clear();
            foreach (var kv in _menuCaptions)
            {
                int item = kv.Key;
                ToolStripMenuItem mi = new ToolStripMenuItem(kv.Value);
                mi.Click += (s, e) => { if (ClickMenu != null) ClickMenu(item); };
                _menu.Items.Add(mi);
            }
        }

        #endregion

        #region painting and mouse

        private RectangleF ViewOf(Bitmap b)
        {
            return _view.IsEmpty ? new RectangleF(0, 0, b.Width, b.Height) : _view;
        }

        /// <summary>Scale and offset from document pixels to control pixels.</summary>
        private bool Transform(out float scale, out PointF offset)
        {
            scale = 1; offset = PointF.Empty;
            Bitmap b = Document;
            if (b == null) return false;
            RectangleF v = ViewOf(b);
            // Only ZoomMode100 is told apart in this stub. Every other zoom mode, such as fitting
            // the width or the height, fits the whole view inside the control, unlike GdPicture,
            // which fits only the named side for those modes.
            if (ZoomMode == ViewerZoomMode.ZoomMode100 && _view.IsEmpty) scale = 1;
            else scale = Math.Min(ClientSize.Width / v.Width, ClientSize.Height / v.Height);
            if (scale <= 0) scale = 1;
            offset = new PointF((ClientSize.Width - v.Width * scale) / 2 - v.X * scale, (ClientSize.Height - v.Height * scale) / 2 - v.Y * scale);
            return true;
        }

        private PointF ToDocument(Point p)
        {
            float s; PointF o;
            Transform(out s, out o);
            return new PointF((p.X - o.X) / s, (p.Y - o.Y) / s);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Bitmap b = Document;
            float s; PointF o;
            if (b == null || !Transform(out s, out o)) return;
            Graphics g = e.Graphics;
            g.InterpolationMode = InterpolationMode.HighQualityBilinear;
            g.DrawImage(b, new RectangleF(o.X, o.Y, b.Width * s, b.Height * s));
            foreach (Region r in _regions)
            {
                RectangleF box = new RectangleF(o.X + r.Box.X * s, o.Y + r.Box.Y * s, r.Box.Width * s, r.Box.Height * s);
                // Every mix mode other than COPYPEN is drawn here as a translucent fill of the
                // region colour. It is not drawn as the raster operation that the mode names.
                using (Brush fill = new SolidBrush(Color.FromArgb(r.Mix == ForegroundMixMode.ForegroundMixModeCOPYPEN ? 255 : 60, r.Fill)))
                    g.FillRectangle(fill, box);
                if (r.BorderWidth > 0)
                    using (Pen pen = new Pen(r.Border, r.BorderWidth) { DashStyle = r.Selected ? DashStyle.Dash : DashStyle.Solid })
                        g.DrawRectangle(pen, box.X, box.Y, box.Width, box.Height);
            }
            if (IsRect())
                using (Pen pen = new Pen(Color.Blue, 1) { DashStyle = DashStyle.Dot })
                    g.DrawRectangle(pen, o.X + _rect.X * s, o.Y + _rect.Y * s, _rect.Width * s, _rect.Height * s);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left && Document != null)
            {
                PointF d = ToDocument(e.Location);
                _dragStart = d;
                _dragScreen = e.Location;
                _viewAtDrag = ViewOf(Document);
                if (MouseMode == ViewerMouseMode.ModeNothing)
                    foreach (Region r in _regions) r.Selected = r.Box.Contains(d);
                if (MouseMode == ViewerMouseMode.ModeDragRectangle || MouseMode == ViewerMouseMode.ModeCropZoom) _rect = RectangleF.Empty;
                Invalidate();
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (_dragStart.HasValue && Document != null)
            {
                PointF d = ToDocument(e.Location), st = _dragStart.Value;
                if (MouseMode == ViewerMouseMode.ModeDragRectangle || MouseMode == ViewerMouseMode.ModeCropZoom)
                {
                    RectangleF r = RectangleF.FromLTRB(Math.Min(st.X, d.X), Math.Min(st.Y, d.Y), Math.Max(st.X, d.X), Math.Max(st.Y, d.Y));
                    _rect = RectangleF.Intersect(r, new RectangleF(0, 0, Document.Width, Document.Height));
                }
                else if (MouseMode == ViewerMouseMode.ModeNavigate && !_view.IsEmpty)
                {
                    float s; PointF o;
                    Transform(out s, out o);
                    _view = new RectangleF(_viewAtDrag.X - (e.X - _dragScreen.X) / s, _viewAtDrag.Y - (e.Y - _dragScreen.Y) / s, _viewAtDrag.Width, _viewAtDrag.Height);
                }
                Invalidate();
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (_dragStart.HasValue && MouseMode == ViewerMouseMode.ModeCropZoom && IsRect())
            {
                _view = _rect;
                _rect = RectangleF.Empty;
            }
            _dragStart = null;
            Invalidate();
            base.OnMouseUp(e);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            _view = RectangleF.Empty;
            Invalidate();
            base.OnMouseDoubleClick(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (_pdfPage != null) _pdfPage.Dispose();
                _menu.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion
    }
}
