namespace ObmeRel
{
    // VsTool Rect Structure
    public struct VsToolRect
    {
        /// <summary>
        /// A struct copy still shares this array, so writing to dCenter through one copy changes
        /// every copy of the rect.
        /// </summary>
        public double[] dCenter;
        public double dAngle;
        public double dWidth;
        public double dHeight;
    }

    // VsTool St Rect Structure
    public struct VsStRect
    {
        public int lXMin;
        public int lYMin;
        public int lXMax;
        public int lYMax;
    }

    // VsTool Image Rect Structure
    public class vsImRect
    {
        /// <summary>
        /// vsImRect is a class, so assignment shares one instance, unlike the two structs here.
        /// </summary>
        public int iX;
        public int iY;
        public int iWidth;
        public int iHeight;
    }
}
