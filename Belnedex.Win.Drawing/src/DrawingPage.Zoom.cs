using Teigha.DatabaseServices;
using Teigha.Geometry;
using Teigha.GraphicsSystem;

namespace Belnedex.Win.Drawing
{
	public partial class DrawingPage
	{
		/// <summary>
		/// Fits the view to the extents of the viewport's drawing; the drawing takes extentsCoef of the view, so 0.7 leaves a 15% margin on each side.
		/// </summary>
		void ZoomExtents(Teigha.GraphicsSystem.View pView, DBObject pVpObj, double extentsCoef)
		{
			Database db = pVpObj.Database;
			using (BlockTableRecord pSpace = (BlockTableRecord)db.CurrentSpaceId.GetObject(OpenMode.ForRead))
			{
				if (pSpace.Bounds == null)
				{
					return;
				}
				Extents3d extents = pSpace.Bounds.Value;
				using (AbstractViewPE pVp = new AbstractViewPE(pView))
				{
					// The extents are taken in eye coordinates, so a turned view fits what it shows.
					extents.TransformBy(pVp.WorldToEye);
				}
				Point3d min = extents.MinPoint;
				Point3d max = extents.MaxPoint;
				Vector3d center = (min.GetAsVector() + max.GetAsVector()) / 2.0;
				pView.Dolly(new Vector3d(center.X, center.Y, 0));
				pView.SetView(pView.Position, pView.Target, pView.UpVector,
					System.Math.Max((max.X - min.X) / extentsCoef, 1e-6), System.Math.Max((max.Y - min.Y) / extentsCoef, 1e-6),
					pView.IsPerspective ? Projection.Perspective : Projection.Parallel);
			}
		}
	}
}
