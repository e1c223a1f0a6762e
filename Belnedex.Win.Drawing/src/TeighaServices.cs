using System;

namespace Belnedex.Win.Drawing {
    /// <summary>
    /// Keeps the drawing engine's runtime services alive from construction until Dispose.
    /// </summary>
    public class TeighaServices : IDisposable {
        private Teigha.Runtime.Services _services = new Teigha.Runtime.Services();

        public void Dispose() {
            if (_services != null) {
                _services.Dispose();
                _services = null;
            }
        }
    }
}
