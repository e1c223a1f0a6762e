/*
 * Outlines the rectangle between a fixed corner and a corner that SetValue moves, rebuilding its
 * four corners at each draw.
 */
using Teigha.Geometry;
using Teigha.GraphicsInterface;

namespace Belnedex.Win.Drawing {
    /// <summary>
    /// The rubber-band rectangle of a window selection, from its first corner to the point last set.
    /// </summary>
    public class RectFram : Drawable {
        private readonly Point3d _firstPoint;
        private Point3d _secondPoint;

        public RectFram(Point3d firstPoint) {
            _firstPoint = firstPoint;
            _secondPoint = firstPoint;
        }

        public void SetValue(Point3d point) {
            _secondPoint = point;
        }

        protected override bool SubWorldDraw(WorldDraw wd) {
            // Corners run in order around the rectangle: from (0,0) and (4,2) it draws (0,0),
            // (4,0), (4,2), (0,2), and the two mixed corners take the first point's Z.
            Point3dCollection points = new Point3dCollection(new Point3d[] {
                _firstPoint,
                new Point3d(_secondPoint.X, _firstPoint.Y, _firstPoint.Z),
                _secondPoint,
                new Point3d(_firstPoint.X, _secondPoint.Y, _firstPoint.Z) });
            wd.Geometry.Polygon(points);
            return true;
        }
    }
}
