namespace ObmeRel
{
    // VsTool Rect Structure
    [System.Serializable]
    public struct vbVsToolRect
    {
        /// <summary>
        /// A struct copy still shares this array, so writing to dCenter through one copy changes
        /// every copy of the rect.
        /// </summary>
        public double[] dCenter;
        public double dAngle;
        public double dWidth;
        public double dHeight;

        public enum RectComponent
        {
            eXPosition = 0,
            eYPosition = 1
        }
    }

    // VsTool St Rect Structure
    public struct vbVsStRect
    {
        public int lXMin;
        public int lYMin;
        public int lXMax;
        public int lYMax;
    }

    // VsTool Image Rect Structure
    public struct vbVsImRect
    {
        /// <summary>
        /// A value type, as the other two rects: callers declare it without New and write into it.
        /// </summary>
        public int iX;
        public int iY;
        public int iWidth;
        public int iHeight;
    }
}
