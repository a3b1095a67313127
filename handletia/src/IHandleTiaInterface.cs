/*
 * Declares an empty COM-visible interface with a fixed interface id.
 */
using System.Runtime.InteropServices;

namespace handletia
{
    [Guid("6D2B422D-5EA2-4352-B6B6-671DEF814698"),ComVisible(true)]
    public interface IHandleTiaInterface
    {
    }
}
