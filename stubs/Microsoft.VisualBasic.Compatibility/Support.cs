// Stand-in for Microsoft.VisualBasic.Compatibility's VB6 helpers: pixel-to-twip conversion.
// A standard module, so Visual Basic callers reach its members as VB6.PixelsToTwipsX.
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    [StandardModule]
    public static class Support
    {
        const double Dpi = 96; // the screen's logical resolution here (Xvfb and Mono's default)

        public static double PixelsToTwipsX(double x) => x * 1440 / Dpi;
        public static double PixelsToTwipsY(double y) => y * 1440 / Dpi;
    }
}
