using System;
using System.Windows.Forms;
using Teigha.DatabaseServices;
using Teigha.Geometry;
using Teigha.GraphicsSystem;

namespace Belnedex.Win.Drawing {
    /// <summary>
    /// Turns the view about its target while the mouse is dragged: a drag across the whole view
    /// width turns it half a turn.
    /// </summary>
    public class OrbitTracker {
        public enum Axis {
            Any
        }

        public Axis AxisMode = Axis.Any;

        private Teigha.GraphicsSystem.View _view = null;
        private Point3d _startPoint;
        private Point3d _position;
        private Point3d _target;
        private Vector3d _upVector;
        private Matrix3d _eyeToWorld;

        public void Init(Control control, Teigha.GraphicsSystem.View view, Point3d startPoint) {
            _view = view;
            _startPoint = startPoint;
            _position = view.Position;
            _target = view.Target;
            _upVector = view.UpVector;
            using (AbstractViewPE pVp = new AbstractViewPE(view)) {
                _eyeToWorld = pVp.EyeToWorld;
            }
        }

        public void SetValue(Point3d point) {
            if (_view == null) return;
            // The drag is measured in the eye coordinates of the view as it was at Init.
            Vector3d delta = (point - _startPoint).TransformBy(_eyeToWorld.Inverse());
            double xAngle = -delta.Y / _view.FieldWidth * Math.PI;
            double yAngle = delta.X / _view.FieldWidth * Math.PI;
            Vector3d xAxis = Vector3d.XAxis.TransformBy(_eyeToWorld);
            Matrix3d rotation = Matrix3d.Rotation(yAngle, _upVector, _target) * Matrix3d.Rotation(xAngle, xAxis, _target);
            _view.SetView(_position.TransformBy(rotation), _target, _upVector.TransformBy(rotation),
                _view.FieldWidth, _view.FieldHeight, _view.IsPerspective ? Projection.Perspective : Projection.Parallel);
        }

        public void Reset() {
            _view = null;
        }
    }
}
