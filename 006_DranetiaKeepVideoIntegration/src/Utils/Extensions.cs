using System;

namespace Dranetia.Keep.VideoIntegration.Utils
{
    public static class Extensions
    {
        /// <summary>Disposes the object when it is disposable; an error of the disposal is logged, not thrown.</summary>
        public static void TryDispose(this object obj)
        {
            var disposable = obj as IDisposable;
            if (disposable == null)
                return;
            try
            {
                disposable.Dispose();
            }
            catch (Exception ex)
            {
                AppLogger.ErrorException(ex);
            }
        }
    }
}
