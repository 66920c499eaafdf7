/*
 * Steps linearly between two colours: the constructor fixes a per-channel increment and resets the
 * running channels, and each NextColor call returns the current colour then advances;
 * StartBlending rewinds.
 */
using System.Runtime.InteropServices;
using System.Drawing;

namespace SysaVo.ChartFX
{
    [ComVisible(false)]
	public class ColorBlender
	{
		private float fFrom_R;
		private float fFrom_G;
		private float fFrom_B;

		private float fRunningR;
		private float fRunningG;
		private float fRunningB;

		private float fSpan_R;
		private float fSpan_G;
		private float fSpan_B;

        private int fAlpha;

        public ColorBlender(Color fromColor, Color toColor, int steps)
        {
            fAlpha = fromColor.A;
            // Reduced by one so the first and last of steps colours hit both ends: red 0 to 255 in
            // 4 steps gives span 85, yielding 0, 85, 170, 255.
            steps--;

			int fromR = fromColor.R;
			int fromG = fromColor.G;
			int fromB = fromColor.B;

			int toR = toColor.R;
			int toG = toColor.G;
			int toB = toColor.B;

			fSpan_R = (float)(toR - fromR)/(float)steps;
			fSpan_G = (float)(toG - fromG)/(float)steps;
			fSpan_B = (float)(toB - fromB)/(float)steps;

			fFrom_R = (float)fromR;
			fFrom_G = (float)fromG;
			fFrom_B = (float)fromB;  
 
			StartBlending();
        }
		public void StartBlending()
		{
			fRunningR = fFrom_R;
			fRunningG = fFrom_G;
			fRunningB = fFrom_B;
		}
		public Color NextColor()
		{
			Color result;

			// Channels are truncated toward zero, and alpha always comes from the start colour.
			result = Color.FromArgb(fAlpha,(int)fRunningR, (int)fRunningG, (int)fRunningB);     

			fRunningR += fSpan_R;  
			fRunningG += fSpan_G;  
			fRunningB += fSpan_B;  

			return (result);
		}
	}
}
