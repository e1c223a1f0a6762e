/*
 * A WinForms user control that holds a Teigha drawing database and renders it through an OpenGL
 * graphics device, with mouse orbit, dolly and wheel zoom. The constructor loads modules, installs
 * host services and registers a layout paper protocol extension. FileOpen or InitializeDatabase
 * then creates the database, subscribes to layout switches and calls InitializeGraphics, which
 * builds the _helperDevice used by painting, mouse handling, hit testing and view changes. The
 * mouse handlers share _mouseMode: MouseDown sets it, MouseMove acts on it and MouseUp returns it
 * to None, while _OrbTracker, _startSelPoint and bDolly carry the drag state. Close unhooks input,
 * removes the protocol extension and disposes the Graphics, device and database, in that order.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using Teigha.DatabaseServices;
using Teigha.GraphicsSystem;
using Teigha.Geometry;
using Teigha.Runtime;

namespace Belnedex.Win.Drawing
{
	public partial class DrawingPage : UserControl
	{
		#region テスト

		public Point3d TargetLocation = new Point3d();
		public bool IsSetTarget = false;
		#endregion

		#region 変数

		/// <summary>
		/// Copied to the helper device only inside InitializeGraphics, and passed to image export.
		/// A change made after the device exists does not reach it until graphics are initialized
		/// again.
		/// </summary>
		public Color BackGroundColor = Color.Black;

		public bool AllowOrbit = true;
		public bool AllowDolly = true;
		/// <summary>
		/// ZoomRateMin is the View.Zoom factor for a backward wheel turn (Delta &lt;= 0), and
		/// ZoomRateMax is inverted for a forward turn. With both at 0.9, one notch forward zooms by
		/// 1/0.9 ≈ 1.111 and one notch back by 0.9, so the two cancel.
		/// </summary>
		public double ZoomRateMin = 0.9;
		public double ZoomRateMax = 0.9;

		#endregion

		#region コンストラクタ

		public DrawingPage()
		{
			SystemObjects.DynamicLinker.LoadApp("GripPoints", false, false);

			SystemObjects.DynamicLinker.LoadApp("PlotSettingsValidator", false, false);
			SystemObjects.DynamicLinker.LoadApp("ExDynamicBlocks", false, false);

			InitializeComponent();
			AddHandler();
			// HostApplicationServices.Current is process-wide, so each new DrawingPage replaces it
			// with a fresh HostAppServ. The next statement casts Current back to HostAppServ, so
			// the order must stay as it is.
			HostApplicationServices.Current = new HostAppServ(null);


			// Sets the DDPLOTSTYLEPATHS environment variable for the process to the printer style
			// sheet directory reported by the host services.
			System.Environment.SetEnvironmentVariable("DDPLOTSTYLEPATHS",
				  ((HostAppServ)HostApplicationServices.Current).FindConfigPath("PrinterStyleSheetDir"));

			_mouseMode = Mode.None;

			_OrbTracker = new OrbitTracker();

			_LayoutPaper = new LayoutPaper();

			// Attaches _LayoutPaper to the Layout class itself rather than to one layout. Close
			// removes it again with DelX.
			RXObject.GetClass(typeof(Layout)).AddX(LayoutPaperPE.GetClass(), _LayoutPaper);

			// ResizeRedraw repaints the whole control on resize. Opaque stops WinForms from
			// painting the background, so the graphics device draws the full client area.
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.Opaque, true);
		}

		#endregion

		#region メンバー変数

		private Database _Database = null;
		public Database Database
		{
			get { return _Database; }
		}
		/// <summary>
		/// Last pointer position in client pixels during a dolly drag. It is replaced on every
		/// move, so each step dollies only by the offset since the previous event.
		/// </summary>
		private Point2d _startSelPoint;

		/// <summary>
		/// Window Graphics whose HDC is handed to the device in InitializeGraphics. Paint also
		/// draws error text with it.
		/// </summary>
		private Graphics _graphics = null;

		private LayoutHelperDevice _helperDevice = null;
		public LayoutHelperDevice HelperDevice
		{
			get { return _helperDevice; }
		}

		private LayoutManager _layoutManager = null;

		private RectFram selRect = null;

		private Mode _mouseMode;

		private OrbitTracker _OrbTracker;

		/// <summary>
		/// True from a dolly MouseDown until MouseUp; while it is false, the Dolly branch of
		/// MouseMove does nothing.
		/// </summary>
		private bool bDolly;

		private LayoutPaper _LayoutPaper;

		private System.ComponentModel.IContainer components = null;

		#endregion

		#region 追加ハンドラー

		public event ShapeOrbitiedEventHandler ShapeOrbitied;

		public event ShapeOrbitingEventHandler ShapeOrbiting;

		public event ZoomChangedEventHandler ZoomChanged;

		public event DolliedEventHandler Dollied;

		public event DollingEventHandler Dolling;
		#endregion

		#region コントロールイベント

		/// <summary>
		/// Zooms about the cursor. The view position is projected to device pixels and its offset
		/// from the cursor is taken. The view is shifted by that pixel offset, zoomed, then shifted
		/// back by the same offset, which now covers a different world distance. For example, with
		/// the position at pixel (150,130) and the cursor at (200,100), the offset is (50,-30).
		/// </summary>
		private void DrawingPage_MouseWheel(object sender, MouseEventArgs e)
		{
			if (_helperDevice == null)
				return;
			using (Teigha.GraphicsSystem.View pView = _helperDevice.ActiveView)
			{
				Point3d pt;
				pt = pView.Position;
				pt = pt.TransformBy(pView.WorldToDeviceMatrix);
				int xDelta = (int)pt.X;
				int yDelta = (int)pt.Y;
				xDelta = e.X - xDelta;
				yDelta = e.Y - yDelta;
				this.Dolly(pView, -xDelta, -yDelta);
				pView.Zoom(e.Delta > 0 ? 1.0 / ZoomRateMax : ZoomRateMin);
				this.Dolly(pView, xDelta, yDelta);
				OnZoomChanged(e);
				this.Invalidate();
			}
		}

		/// <summary>
		/// The device's Update does the drawing. An exception is written as black text at (150,150)
		/// instead of being thrown. With no device nothing is drawn, and because the control is
		/// Opaque the old pixels remain.
		/// </summary>
		private void DrawingPage_Paint(object sender, PaintEventArgs e)
		{
			if (_helperDevice != null)
			{

				try
				{
					_helperDevice.Update();
				}
				catch (System.Exception ex)
				{

					using (Font font = new Font("Arial", 16))
					using (SolidBrush brush = new SolidBrush(Color.Black))
						_graphics.DrawString(ex.ToString(), font, brush, new PointF(150, 150));
				}
			}
		}

		/// <summary>
		/// Escape cancels the current mouse mode, then invalidates both the device and the control
		/// so a cleared rubber band disappears.
		/// </summary>
		private void DrawingPage_KeyDown(object sender, KeyEventArgs e)
		{
			Keys key = e.KeyCode;
			switch (key)
			{
				case Keys.Escape:

					DisableCommand();

					if (_helperDevice != null)
					{
						_helperDevice.Invalidate();
					}

					this.Invalidate();

					break;
			}
		}

		/// <summary>
		/// Left (with AllowOrbit) selects Orbit and middle (with AllowDolly) selects Dolly. Any
		/// other button leaves _mouseMode unchanged, so the switch acts on whatever mode was
		/// already set. The orbit tracker starts from the world point under the cursor.
		/// </summary>
		private void DrawingPage_MouseDown(object sender, MouseEventArgs e)
		{
			if (_helperDevice == null)
				return;
			if (e.Button == MouseButtons.Left && AllowOrbit)
			{
				_mouseMode = Mode.Orbit;
			}
			else if (e.Button == System.Windows.Forms.MouseButtons.Middle && AllowDolly)
			{
				_mouseMode = Mode.Dolly;
			}
			switch (_mouseMode)
			{
				case Mode.Orbit:
					_OrbTracker.Init(this, _helperDevice.ActiveView, ToEyeToWorld(e.X, e.Y));
					break;
				case Mode.Dolly:
					_startSelPoint = new Point2d(e.X, e.Y);
					bDolly = true;
					break;
			}
		}

		/// <summary>
		/// In Dolly mode each move dollies by the pixel step since the last event. For example, a
		/// move from (100,100) to (110,95) calls Dolly(10,-5). In Orbit mode the tracker receives
		/// the world point under the cursor and listeners get ShapeOrbiting.
		/// </summary>
		private void DrawingPage_MouseMove(object sender, MouseEventArgs e)
		{

				switch (_mouseMode)
				{
					case Mode.Selection:
					case Mode.ZoomWindow:
						selRect.SetValue(ToEyeToWorld(e.X, e.Y));
						this.Invalidate();
						break;
					case Mode.Orbit:
						_OrbTracker.SetValue(ToEyeToWorld(e.X, e.Y));
						this.Invalidate();
						OnShapeOrbiting(e);

						break;
					case Mode.Dolly:
						if (bDolly)
						{
							using (Teigha.GraphicsSystem.View pView = _helperDevice.ActiveView)
							{
								Dolly(pView, (int)(e.X - _startSelPoint.X), (int)(e.Y - _startSelPoint.Y));
								_startSelPoint = new Point2d(e.X, e.Y);
								OnDolling(e);
								this.Invalidate();
							}
						}

						break;
				}

		}

		/// <summary>
		/// Any button release fires Orbited or Dollied for the active drag and returns the mode to
		/// None.
		/// </summary>
		private void DrawingPage_MouseUp(object sender, MouseEventArgs e)
		{
			switch (_mouseMode)
			{
				case Mode.Orbit:
					_OrbTracker.Reset();
					OnShapeOrbited(e);
					break;
				case Mode.Dolly:
					bDolly = false;
					OnDollied(e);
					break;
			}
			_mouseMode = Mode.None;
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			ResizeDrawingPage();
		}
		#endregion

		#region イベント発火
		/// <summary>
		/// Each raiser fires its event only when it has subscribers and forwards the mouse
		/// arguments with this control as sender.
		/// </summary>
		public void OnShapeOrbited(MouseEventArgs e)
		{
			if (ShapeOrbitied != null)
			{
				ShapeOrbitied(this, e);
			}
		}

		public void OnShapeOrbiting(MouseEventArgs e)
		{
			if (ShapeOrbiting != null)
			{
				ShapeOrbiting(this, e);
			}
		}

		public void OnZoomChanged(MouseEventArgs e)
		{
			if (ZoomChanged != null)
			{
				ZoomChanged(this, e);
			}

		}

		public void OnDollied(MouseEventArgs e)
		{
			if (Dollied != null)
			{
				Dollied(this, e);
			}
		}

		public void OnDolling(MouseEventArgs e)
		{
			if (Dolling != null)
			{
				Dolling(this, e);
			}
		}

		/// <summary>
		/// LayoutSwitched handler. It cancels the current mode, disposes the device and Graphics,
		/// then rebuilds both so the views match the newly active layout.
		/// </summary>
		private void ReinitGraphDevice(object sender, Teigha.DatabaseServices.LayoutEventArgs e)
		{
			DisableCommand();
			_helperDevice.Dispose();
			_graphics.Dispose();
			InitializeGraphics();
		}
		#endregion

		#region 作図メソッド
		/// <summary>
		/// Turns a point into a square of side 2*margin. For example, (100,50) with margin 3
		/// becomes (97,47)-(103,53).
		/// </summary>
		public ObjectIdCollection HitTestEntities(int x, int y, int margin)
		{

			return HitTestEntities(x - margin, y - margin, x + margin, y + margin);
		}

		/// <summary>
		/// Runs a crossing selection over the two device-pixel corners on the active view, so
		/// entities that are partly inside also count. Hits collected in pIdsVS are copied into a
		/// new collection, which is empty when nothing is hit. Needs an initialized _helperDevice.
		/// </summary>
		public ObjectIdCollection HitTestEntities(int x1, int y1, int x2, int y2)
		{
			ObjectIdCollection pRes = new ObjectIdCollection();

			using (Teigha.GraphicsSystem.View pView = _helperDevice.ActiveView)
			{
				ObjectIdCollection pIdsVS = new ObjectIdCollection();
				Point2d pt1 = new Point2d(x1, y1);

				Point2d pt2 = new Point2d(x2, y2);

				Point2dCollection pPts = new Point2dCollection(new Point2d[] { pt1, pt2 });

				pView.Select(pPts, new SR(pIdsVS, _Database.CurrentSpaceId), Teigha.GraphicsSystem.SelectionMode.Crossing);

				if (pIdsVS.Count > 0)
				{
					foreach (ObjectId id in pIdsVS)
					{
						pRes.Add(id);
					}

				}

			}
			return pRes;
		}

		/// <summary>
		/// The pixel offset is negated, then mapped through the inverse of screen×projection into
		/// view space, so the camera moves opposite to the given pixel offset.
		/// </summary>
		public void Dolly(Teigha.GraphicsSystem.View pView, int x, int y)
		{
			Vector3d vDolly = new Vector3d(-x, -y, 0);
			vDolly = vDolly.TransformBy((pView.ScreenMatrix * pView.ProjectionMatrix).Inverse());
			pView.Dolly(vDolly);
		}

		#endregion

		#region データベースの初期化初期化やファイルの読み込み
		#region ファイルの読み込み
		/// <summary>
		/// Tears down in order before loading: unsubscribe from the old layout manager and clear
		/// the working database, dispose the device (its context was built on the database), then
		/// dispose the database. The new Database(false,false) is filled from the file.
		/// </summary>
		public void FileOpen(string sFilePath, bool bPartialMode)
		{

			if (_layoutManager != null)
			{
				// Deinitialize graphics device
				_layoutManager.LayoutSwitched -= new Teigha.DatabaseServices.LayoutEventHandler(ReinitGraphDevice);
				HostApplicationServices.WorkingDatabase = null;
				_layoutManager = null;
			}
			bool bFileOpenSuccess = true;


			if (_helperDevice != null)
			{
				_helperDevice.Dispose();
				_helperDevice = null;
			}

			if (_Database != null)
			{
				_Database.Dispose();
			}

			_Database = new Database(false, false);

			try
			{
				string fileExt = System.IO.Path.GetExtension(sFilePath);
				// Upper-casing makes ".dwg" and ".DWG" match alike. Any other extension reads
				// nothing but still counts as success, so graphics are set up for the empty
				// database.
				fileExt = fileExt.ToUpper();

				if (fileExt.EndsWith(".DWG"))
				{
					//DWGファイルの読み込みは通常はこちら
					_Database.ReadDwgFile(sFilePath, FileOpenMode.OpenForReadAndAllShare, false, "", bPartialMode);
				}
				else if (fileExt.EndsWith(".DXF"))
				{
					//DXFの読み込みはこちら
					_Database.DxfIn(sFilePath, "");
				}

			}
			catch (System.Exception ex)
			{
				// On failure no device is created, so Paint draws nothing and the mouse-down and
				// wheel handlers return early.
				MessageBox.Show(ex.Message);

				bFileOpenSuccess = false;
			}

			if (bFileOpenSuccess)
			{
				HostApplicationServices.WorkingDatabase = _Database;
				_layoutManager = LayoutManager.Current;
				_layoutManager.LayoutSwitched += new Teigha.DatabaseServices.LayoutEventHandler(ReinitGraphDevice);

				string sMapPath = HostApplicationServices.Current.FontMapFileName;

				this.Text = String.Format("OdViewExMgd - [{0}]", sFilePath);

				InitializeGraphics();

				this.Invalidate();
			}
		}

		#endregion
		#region データベースの初期化
		/// <summary>
		/// Unlike FileOpen, this keeps the existing device until InitializeGraphics disposes and
		/// replaces it. Database(true,true) is created with default contents instead of being read
		/// from a file.
		/// </summary>
		public void InitializeDatabase()
		{
			if (_layoutManager != null)
			{
				// Deinitialize graphics device
				_layoutManager.LayoutSwitched -= new Teigha.DatabaseServices.LayoutEventHandler(ReinitGraphDevice);
				HostApplicationServices.WorkingDatabase = null;
				_layoutManager = null;
			}

			if (_Database != null)
			{
				_Database.Dispose();
			}

			_Database = new Database(true, true);

			HostApplicationServices.WorkingDatabase = _Database;
			_layoutManager = LayoutManager.Current;
			_layoutManager.LayoutSwitched += new Teigha.DatabaseServices.LayoutEventHandler(ReinitGraphDevice);


			string sMapPath = HostApplicationServices.Current.FontMapFileName;


			InitializeGraphics();

			this.Invalidate();
		}
		#endregion
		#endregion
		#region グラフィックモジュールの初期化
		/// <summary>
		/// Needs _Database to be set; reading Handle creates the window if it does not exist yet.
		/// Each property is set only when the OpenGL device reports it. SetupActiveLayoutViews
		/// builds the helper device for the active layout, then the palette, size and 2D-optimized
		/// render mode are applied. Any failure is shown in a message box rather than thrown.
		/// </summary>
		public void InitializeGraphics()
		{
			try
			{
				IntPtr hWnd = Handle;

				if (_graphics != null)
					_graphics.Dispose();

				_graphics = Graphics.FromHwnd(hWnd);

			using (GsModule icadDevice = (Teigha.GraphicsSystem.GsModule)SystemObjects.DynamicLinker.LoadModule("WinOpenGL.txv", false, true))
			{
				using (Device pDevice = icadDevice.CreateDevice())
				{
					using (Dictionary pProps = pDevice.Properties)
					{
						if (pProps.Contains("WindowHWND"))
							pProps.AtPut("WindowHWND", new RxVariant(hWnd));
						if (pProps.Contains("WindowHDC"))
							pProps.AtPut("WindowHDC", new RxVariant(_graphics.GetHdc()));
						if (pProps.Contains("DoubleBufferEnabled"))
							pProps.AtPut("DoubleBufferEnabled", new RxVariant(true));
						if (pProps.Contains("EnableSoftwareHLR"))
							pProps.AtPut("EnableSoftwareHLR", new RxVariant(true));
						if (pProps.Contains("DiscardBackFaces"))
							pProps.AtPut("DiscardBackFaces", new RxVariant(true));
					}

					Teigha.GraphicsInterface.ContextForDbDatabase pDbContext = new Teigha.GraphicsInterface.ContextForDbDatabase(_Database);

					pDbContext.UseGsModel = true;

					if (_helperDevice != null)
					{
						_helperDevice.Dispose();
					}

					_helperDevice = Teigha.GraphicsSystem.LayoutHelperDevice.SetupActiveLayoutViews(pDevice, pDbContext);

					_helperDevice.BackgroundColor = BackGroundColor;

					Aux.PreparePlotstyles(_Database, pDbContext);
				}

			}

                // The device has no size until ResizeDrawingPage passes it the control's Size.
                // ChangeActiveViewMode then invalidates the whole model.
                _helperDevice.SetLogicalPalette(Device.DarkPalette);

				ResizeDrawingPage();

				ChangeActiveViewMode(RenderMode.k2DOptimized);



			}
			catch (System.Exception ex)
			{
				MessageBox.Show(ex.ToString());
			}

		}

		#endregion
		#region 選択割込み（繰り返し入力解除
		/// <summary>
		/// Erases the rubber-band rectangle from the active top view, if there is one, and forgets
		/// it.
		/// </summary>
		public void InterruptSelection()
		{
			if (selRect != null)
			{
				
				Aux.GetActiveTopView(this._Database, this._helperDevice).Erase(selRect);
			}
			selRect = null;
		}

		#endregion

		#region 終了処理
		/// <summary>
		/// Input handlers are removed first so no event reaches the objects disposed below. DelX
		/// undoes the constructor's AddX. Paint stays wired, but with no device it draws nothing.
		/// </summary>
		public void Close()
		{
			RemoveHandler();

			_OrbTracker.Reset();

			InterruptSelection();

			RXObject.GetClass(typeof(Layout)).DelX(LayoutPaperPE.GetClass());

			if (_layoutManager != null)
			{
				_layoutManager.LayoutSwitched -= new Teigha.DatabaseServices.LayoutEventHandler(ReinitGraphDevice);
				HostApplicationServices.WorkingDatabase = null;
				_layoutManager = null;
			}

			if (_graphics != null)
			{
				_graphics.Dispose();
				_graphics = null;
			}

			if (_helperDevice != null)
			{
				_helperDevice.Dispose();
				_helperDevice = null;
			}

			if (_Database != null)
			{
				_Database.Dispose();
				_Database = null;
			}

		}

		/// <summary>
		/// Does nothing until a device exists.
		/// </summary>
		public void ResizeDrawingPage()
		{
			if (_helperDevice != null)
			{
				_helperDevice.OnSize(Size);
				this.Invalidate();
			}
		}
		#endregion

		#region 作図に関わらず使うメソッド
		#region LisBoundBlock


		/// <summary>
		/// Uses the paper space layout. When that layout has no viewports, its own extents fill
		/// bbox. Returns true only when the minimum and maximum points differ.
		/// </summary>
		public bool GetLayoutExtents(Database db, Teigha.GraphicsSystem.View pView, ref BoundBlock3d bbox)
		{
			ObjectId id = db.BlockTableId;
			id = ((BlockTable)id.GetObject())[BlockTableRecord.PaperSpace];
			id = ((BlockTableRecord)id.GetObject()).LayoutId;
			Layout pLayout = (Layout)id.GetObject();
			Extents3d ext = new Extents3d();
			if (pLayout.GetViewports().Count > 0)
			{
				bool bFirst = true;
				foreach (ObjectId oid in pLayout.GetViewports())
				{
					if (bFirst)
					{
						bFirst = false;
					}
					else
					{
						Viewport pViewport = (Viewport)oid.GetObject();
					}
				}


				// move the extents from paperspace to modelspace
				ext.TransformBy(pView.ViewingMatrix);
				bbox.Set(ext.MinPoint, ext.MaxPoint);
			}
			else
			{
				ext = pLayout.Extents;
			}

			bbox.Set(ext.MinPoint, ext.MaxPoint);

			return ext.MinPoint != ext.MaxPoint;
		}

		/// <summary>
		/// Reads the extents stored on the model space layout. The using blocks dispose the block
		/// table and layout afterward.
		/// </summary>
		public BoundBlock3d GetLayoutExtents()
		{
			BoundBlock3d box = new BoundBlock3d();

			using (BlockTable pBlocks = (BlockTable)_Database.BlockTableId.GetObject())
			{
				ObjectId id = pBlocks[BlockTableRecord.ModelSpace];
				id = ((BlockTableRecord)id.GetObject()).LayoutId;
				using (Layout pLayout = (Layout)id.GetObject())
				{
					Extents3d extents = new Extents3d();
					extents = pLayout.Extents;
					box.Set(extents.MinPoint, extents.MaxPoint);
				}
			}
			return box;
		}

		/// <summary>
		/// Bounds is nullable (SetView checks it), so Value throws here when model space has no
		/// bounds.
		/// </summary>
		public BoundBlock3d GetModelSpaceExtents()
		{
			BoundBlock3d box = new BoundBlock3d();

			using (BlockTable pBlocks = (BlockTable)_Database.BlockTableId.GetObject())
			{
				Extents3d extents = ((BlockTableRecord)pBlocks[BlockTableRecord.ModelSpace].GetObject()).Bounds.Value;

				box.Set(extents.MinPoint, extents.MaxPoint);
			}
			return box;
		}
		#endregion

		/// <summary>
		/// Opens the active viewport for write, fits its graphics view with ZoomExtents using
		/// extentsCoef, and writes the view back to the viewport. The orbit tracker is reset
		/// because the view has changed.
		/// </summary>
		public void ZoomFitPage(double extentsCoef = 1)
		{
			using (DBObject pVpObj = Aux.GetActiveViewportId(_Database).GetObject(Teigha.DatabaseServices.OpenMode.ForWrite))
			{
				AbstractViewportData pVp = new AbstractViewportData(pVpObj);
				var pView = pVp.GsView;

				ZoomExtents(pView, pVpObj, extentsCoef);


				pVp.SetView(pView);

				pVp.Dispose();
				pVpObj.Dispose();
				_OrbTracker.Reset();
			}
		}

		#endregion

		#region マウスモード
		/// <summary>
		/// Selection clears its rubber band and Orbit resets its tracker. Every mode ends as None.
		/// </summary>
		public void DisableCommand()
		{
			switch (_mouseMode)
			{
				case Mode.Selection:
					InterruptSelection();
					break;
				case Mode.Orbit:
					_OrbTracker.Reset();
					break;
			}
			_mouseMode = Mode.None;
		}
		#endregion
		#region マウス座標系を３次元空間に
		/// <summary>
		/// Maps a pixel to view space through the inverse of screen×projection and sets Z to 0 so
		/// the point lies on the view plane. EyeToWorld then gives the world point.
		/// </summary>
		public Point3d ToEyeToWorld(int x, int y)
		{
			using (Teigha.GraphicsSystem.View pView = _helperDevice.ActiveView)
			{
				Point3d ptRes = new Point3d(x, y, 0);
				ptRes = ptRes.TransformBy((pView.ScreenMatrix * pView.ProjectionMatrix).Inverse());

				ptRes = new Point3d(ptRes.X, ptRes.Y, 0);

				using (AbstractViewPE pVp = new AbstractViewPE(pView))
				{
					return ptRes.TransformBy(pVp.EyeToWorld);
				}
			}
		}
		#endregion


		#region ビューの変更系コマンド
		/// <summary>
		/// Both corners are moved into eye space, and a window narrower or shorter than 1e-10 is
		/// ignored. The view dollies to the window centre, then zooms by the smaller ratio so the
		/// whole window fits. For example, a 100×50 field and a 20×20 window give ratios 5 and 2.5;
		/// Zoom(2.5) fits the height exactly and leaves width to spare.
		/// </summary>
		public void ZoomWindow(Point3d pt1, Point3d pt2)
		{
			using (Teigha.GraphicsSystem.View pView = _helperDevice.ActiveView)
			{
				using (AbstractViewPE pVp = new AbstractViewPE(pView))
				{

					//ピックした点を視線座標系に
					pt1 = pt1.TransformBy(pVp.WorldToEye);

					pt2 = pt2.TransformBy(pVp.WorldToEye);

					Vector3d vTemp = pt2 - pt1;

					if (vTemp.X >= -0.0000000001 && vTemp.X <= 0.0000000001)
					{
						return;
					}

					if (vTemp.Y >= -0.0000000001 && vTemp.Y <= 0.0000000001)
					{
						return;
					}






					Point3d center = pt1 + vTemp / 2.0;

					pView.Dolly(center.GetAsVector());

					double dWidthRatio = pView.FieldWidth / Math.Abs(vTemp.X);
					double dHeightRatio = pView.FieldHeight / Math.Abs(vTemp.Y);

					if (dWidthRatio < dHeightRatio)
						pView.Zoom(dWidthRatio);
					else
						pView.Zoom(dHeightRatio);


					this.Invalidate();


					_OrbTracker.Reset();

				}

			}
		}

		/// <summary>
		/// Only switches the mode to Zoom. A later left or middle press replaces it with Orbit or
		/// Dolly when those are allowed.
		/// </summary>
		public void ZoomWindow()
		{
			InterruptSelection();

			_mouseMode = Mode.Zoom;
		}
		#endregion
		#region ファイルの保存系
		/// <summary>
		/// Returns the caught exception instead of throwing it, and returns null on success.
		/// </summary>
		public System.Exception SaveFile(string filePath, FileFormats fileFormat, FileVersions fileVersion, bool isThumbnailImage)
		{
			System.Exception ex = null;
			try
			{
				SaveType saveType = ToSaveType(fileFormat);
				DwgVersion dwgFileVersion = ToFileVersion(fileVersion);

				var iso = 16;

				_Database.SaveAs(filePath, saveType, dwgFileVersion, isThumbnailImage, iso);



			}
			catch (System.Exception ex2)
			{
				ex = ex2;
			}
			return ex;
		}
		#endregion
		#region 画像書き出し系
		/// <summary>
		/// Uses the control's current pixel size and background colour.
		/// </summary>
		public void SaveAsImage(System.String filePath)
		{
			ImportExport.SaveImage(this._Database, this._helperDevice, this.Width, this.Height, filePath, BackGroundColor);
		}

		public Bitmap GetImage()
		{
			return ImportExport.GetBitmap(this._Database, this._helperDevice, this.Width, this.Height, BackGroundColor);
		}
		#endregion
		#region　ビューのレンダリング設定
		/// <summary>
		/// Invalidating the whole model makes the geometry regenerate in the new mode. It does not
		/// repaint the control; SetDrawStyle adds that.
		/// </summary>
		void ChangeActiveViewMode(RenderMode rndMode)
		{
			_helperDevice.ActiveView.Mode = rndMode;
			this._helperDevice.Model.Invalidate(InvalidationHint.kInvalidateAll);
		}

		public void SetDrawStyle(Teigha.GraphicsSystem.RenderMode mode)
		{
			ChangeActiveViewMode(mode);
			this.Invalidate();
		}
		#endregion
		#region 座標軸の表示
		public void SetAxisMode(OrbitTracker.Axis axisMode)
		{
			_OrbTracker.AxisMode = axisMode;
		}
		#endregion
		#region 描き直し系
		public void Regenerate()
		{
			if (_helperDevice != null)
			{
				_helperDevice.Model.Invalidate(InvalidationHint.kInvalidateAll);
			}
			this.Invalidate();
		}

		#endregion
		#region ビュー変更系

		/// <summary>
		/// Angles are in degrees. The eye is the centre of the model extents and the start point is
		/// the middle of their min-X face, rotated about the X, Y, then Z axes through the centre.
		/// For extents (0,0,0)-(10,4,2) and zAngle 90, the centre is (5,2,1) and (0,2,1) rotates to
		/// (5,-3,1). The rotated point is SetView's first argument and the centre its second.
		/// Nothing changes when model space has no bounds.
		/// </summary>
		public void SetView(double xAngle, double yAngle, double zAngle, Vector3d up)
		{
			if (_Database != null)
			{

				using (Teigha.GraphicsSystem.View pView = _helperDevice.ActiveView)
				{
					using (BlockTable pBlocks = (BlockTable)_Database.BlockTableId.GetObject())
					{
						using (BlockTableRecord pSpace = (BlockTableRecord)pBlocks[BlockTableRecord.ModelSpace].GetObject())
						{

							if (pSpace.Bounds != null)
							{
								Extents3d extents = pSpace.Bounds.Value;

								Point3d min = extents.MinPoint;
								Point3d max = extents.MaxPoint;

								// viewCenter is the center of the model extents
								Point3d viewCenter = (min + max.GetAsVector()) / 2.0;

								Point3d viewEye = new Point3d(viewCenter.X, viewCenter.Y, viewCenter.Z);

								// viewTarget is initially the center of the left side of the model extents
								Point3d viewTarget = new Point3d(min.X, viewEye.Y, viewEye.Z);

								// No rotation in X from default view direction
								if (xAngle != 0.0)
								{
									viewTarget = viewTarget.RotateBy(OdaToRadian(xAngle), Vector3d.XAxis, viewEye);
								}
								// No rotation in Y from default view direction
								if (yAngle != 0.0)
								{
									viewTarget = viewTarget.RotateBy(OdaToRadian(yAngle), Vector3d.YAxis, viewEye);
								}
								// No rotation in Z from default view direction
								if (zAngle != 0.0)
								{
									viewTarget = viewTarget.RotateBy(OdaToRadian(zAngle), Vector3d.ZAxis, viewEye);
								}

								pView.SetView(viewTarget, viewEye, up, pView.FieldWidth, pView.FieldHeight,
									pView.IsPerspective ? Projection.Perspective : Projection.Parallel);
							}
						}
					}
				}
			}
		}
		#endregion
		#region ハンドラー設定系
		/// <summary>
		/// Paint is wired in InitializeComponent instead, so RemoveHandler leaves it connected.
		/// </summary>
		private void AddHandler()
		{
			KeyDown += new KeyEventHandler(DrawingPage_KeyDown);

			MouseDown += new MouseEventHandler(DrawingPage_MouseDown);
			MouseMove += new MouseEventHandler(DrawingPage_MouseMove);
			MouseUp += new MouseEventHandler(DrawingPage_MouseUp);
			MouseWheel += new MouseEventHandler(DrawingPage_MouseWheel);
		}

		private void RemoveHandler()
		{
			KeyDown -= new KeyEventHandler(DrawingPage_KeyDown);
			MouseDown -= new MouseEventHandler(DrawingPage_MouseDown);
			MouseMove -= new MouseEventHandler(DrawingPage_MouseMove);
			MouseUp -= new MouseEventHandler(DrawingPage_MouseUp);
			MouseWheel -= new MouseEventHandler(DrawingPage_MouseWheel);
		}
		#endregion
		#region アエロ系
		/// <summary>
		/// Passes 0 to DwmEnableComposition, which turns desktop composition off.
		/// </summary>
		void DisableAero()
		{
			Win32DwmEnableComposition(0);
		}

		[DllImport("dwmapi.dll", EntryPoint = "DwmEnableComposition")]
		protected static extern uint Win32DwmEnableComposition(uint uCompositionAction);
		#endregion
		#region GetLayoutExtends
		/// <summary>
		/// Any unlisted format falls back to Dwg.
		/// </summary>
		private static SaveType ToSaveType(FileFormats fileFormat)
		{
			SaveType type = SaveType.Dwg;
			switch (fileFormat)
			{
				case FileFormats.DWG:
					type = SaveType.Dwg;
					break;
				case FileFormats.DXF:
					type = SaveType.Dxf;
					break;
			}
			return type;
		}

		/// <summary>
		/// Unlisted values fall back to v18, the same as AC2004; Latest maps to DwgVersion.Current.
		/// </summary>
		private static DwgVersion ToFileVersion(FileVersions fileVersion)
		{
			DwgVersion version = DwgVersion.v18;

			switch (fileVersion)
			{
				case FileVersions.AC12:
					version = DwgVersion.v12;
					break;
				case FileVersions.AC13:
					version = DwgVersion.v13;
					break;
				case FileVersions.AC14:
					version = DwgVersion.v14;
					break;
				case FileVersions.AC2000:
					version = DwgVersion.v15;
					break;
				case FileVersions.AC2004:
					version = DwgVersion.v18;
					break;
				case FileVersions.AC2007:
					version = DwgVersion.v21;
					break;

				case FileVersions.AC2010:
					version = DwgVersion.v24;
					break;
				case FileVersions.AC2013:
					version = DwgVersion.v27;
					break;

				case FileVersions.Latest:
					version = DwgVersion.Current;
					break;
			}
			return version;
		}
		#endregion
		#region  ToRadian
		/// <summary>
		/// Degrees to radians; for example, 90 gives π/2.
		/// </summary>
		private static double OdaToRadian(double dAngle)
		{
			return dAngle * Math.PI / 180;
		}
		#endregion

		#region 用紙モデルの印刷範囲の設定
		/// <summary>
		/// Opens the current space's layout for write inside a transaction and sets its plot window
		/// from the X and Y of both points, ignoring Z. Commit makes the change stick.
		/// </summary>
		void SetWindowPrint(Point3d pt1, Point3d pt2)
		{

			using (Teigha.DatabaseServices.Transaction pTr = _Database.TransactionManager.StartTransaction())
			{
				using (BlockTableRecord pBtr = (BlockTableRecord)_Database.CurrentSpaceId.GetObject())
				{
					using (Layout pLayout = (Layout)pBtr.LayoutId.GetObject(OpenMode.ForWrite))
					{
						PlotSettingsValidator.Current.SetPlotWindowArea(pLayout, new Extents2d(pt1.X, pt1.Y, pt2.X, pt2.Y));
					}
				}
				pTr.Commit();
			}
		}
		#endregion

		#region デザイナー
		/// <summary>
		/// Releases only the designer components. The database, device and Graphics are released
		/// only by Close.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.SuspendLayout();
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.White;
			this.Name = "DrawingPage";
			this.Size = new System.Drawing.Size(313, 263);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.DrawingPage_Paint);
			this.ResumeLayout(false);
		}
		#endregion

		#region ファイル系

		public enum FileFormats
		{
			DWG,
			DXF
		}

		public enum FileVersions
		{
			AC12,
			AC13,
			AC14,
			AC2000,
			AC2004,
			AC2007,
			AC2010,
			AC2013,
			Latest
		}



		#endregion

		#region マウスモード
		/// <summary>
		/// MouseDown sets Orbit and Dolly, ZoomWindow() sets Zoom, and MouseUp and DisableCommand
		/// reset the mode to None.
		/// </summary>
		public enum Mode
		{
			None,
			Selection,
			DragDrop,
			ZoomWindow,
			Zoom,
			Orbit,
			Dolly
		}
		#endregion


		/// <summary>
		/// All five share the MouseEventArgs signature and are raised by the matching On* methods.
		/// </summary>
		public delegate void ShapeOrbitiedEventHandler(object sender, MouseEventArgs e);

		public delegate void ShapeOrbitingEventHandler(object sender, MouseEventArgs e);

		public delegate void ZoomChangedEventHandler(object sender, MouseEventArgs e);

		public delegate void DolliedEventHandler(object sender, MouseEventArgs e);

		public delegate void DollingEventHandler(object sender, MouseEventArgs e);
	}
}
