using Teigha.DatabaseServices;
using Teigha.GraphicsSystem;

namespace Belnedex.Win.Drawing {
    /// <summary>
    /// Selection reactor that collects the picked objects lying directly in the given space.
    /// </summary>
    public class SR : SelectionReactor {
        private readonly ObjectIdCollection _selected;
        private readonly ObjectId _spaceId;

        public SR(ObjectIdCollection selected, ObjectId spaceId) {
            _selected = selected;
            _spaceId = spaceId;
        }

        public override bool Selected(DrawableDesc pDrawableDesc) {
            DrawableDesc desc = pDrawableDesc;
            // The object counts when its parent is the space; nested parts report their top object.
            while (desc.Parent != null && desc.Parent.PersistId != _spaceId) {
                desc = desc.Parent;
            }
            if (desc.Parent != null && !_selected.Contains(desc.PersistId)) {
                _selected.Add(desc.PersistId);
            }
            return true;
        }
    }
}
