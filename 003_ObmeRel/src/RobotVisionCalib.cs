namespace ObmeRel
{
    public class RobotVisionCalib
    {
        private int _iNumPts;

        public int _oCamImage;

        public double[,] dImagePts;
        public double[,] dRobotPts;

        public double[] dAngle0Vector;
        public double[] dAngle90Vector;
        private double[] dGoodAngle0Vector;
        private double[] dGoodAngle90Vector;

        public double RMS;
        public double MaxError;
        public double RmsA;
        public double MaxErrorA;

        public double[,] VisionToRobotTrans;
        public double[,] RobotToVisionTrans;

        /// <summary>
        /// Uses rows 0 and 1 and all four columns. The input needs x, y and z, and the output z is
        /// always 0. For example, with row 0 = [1, 0, 0, 10] and point (2, 3, 4), output x is 12.
        /// </summary>
        private void vsTrans4x2(double[,] dTrans, double[] dPoint, ref double[] dTPoint)
        {
            double _dPoint0;
            double _dPoint1;
            double _dPoint2;

            double _dPStep1;
            double _dPStep2;
            double _dPStep3;
            double _dPStep4;
            double _dPStep5;
            double _dPStep6;
            _dPoint0 = dPoint[0];
            _dPoint1 = dPoint[1];
            _dPoint2 = dPoint[2];
            _dPStep2 = dTrans[0, 1] * _dPoint1;
            _dPStep1 = dTrans[0, 0] * _dPoint0;
            _dPStep3 = _dPStep1 + _dPStep2;
            _dPStep5 = dTrans[0, 2] * _dPoint2;
            _dPStep4 = _dPStep3 + _dPStep5;


            double _ddTPoint0;
            _ddTPoint0 = dTrans[0, 3];
            dTPoint[0] = _ddTPoint0 + _dPStep4;
            _dPStep2 = dTrans[1, 1] * _dPoint1;
            _dPStep1 = dTrans[1, 0] * _dPoint0;
            _dPStep3 = _dPStep1 + _dPStep2;
            _dPStep5 = dTrans[1, 2] * _dPoint2;
            _dPStep4 = _dPStep3 + _dPStep5;
            _dPStep6 = dTrans[1, 3];
            dTPoint[1] = _dPStep6 + _dPStep4;
            dTPoint[2] = 0.0;
        }

        /// <summary>
        /// Uses only input x and y, so column 2 of dTrans is ignored. Fills three output values and
        /// needs three matrix rows.
        /// </summary>
        private void vsTrans4x3(double[,] dTrans, double[] dPoint, ref double[] dTPoint)
        {
            double _dPoint0;
            double _dPoint1;

            double _dPStep1;
            double _dPStep2;
            double _dPStep3;
            double _dPStep4;
            double _dPStep5;
            double _dPStep6;
            double _dPStep7;
            _dPoint0 = dPoint[0];
            _dPoint1 = dPoint[1];

            _dPStep2 = dTrans[0, 1] * _dPoint1;
            _dPStep1 = dTrans[0, 0] * _dPoint0;
            _dPStep3 = _dPStep1 + _dPStep2;

            double _ddTPoint0;
            _ddTPoint0 = dTrans[0, 3];
            dTPoint[0] = _ddTPoint0 + _dPStep3;
            _dPStep5 = dTrans[1, 1] * _dPoint1;
            _dPStep4 = dTrans[1, 0] * _dPoint0;
            _dPStep6 = _dPStep4 + _dPStep5;
            _dPStep7 = dTrans[1, 3];
            dTPoint[1] = _dPStep7 + _dPStep6;
            _dPStep1 = dTrans[2, 1] * _dPoint1;
            _dPStep2 = dTrans[2, 0] * _dPoint0;
            _dPStep3 = _dPStep2 + _dPStep1;
            _dPStep5 = dTrans[2, 3];
            dTPoint[2] = _dPStep5 + _dPStep3;
        }

        /// <summary>
        /// Selects the transform by reference equality, so a copy holding the same values returns
        /// -1. If both fields hold one array, the robot-to-vision path wins. dOutPoint must already
        /// be allocated, because elements are written in place. A null dTrans throws if either
        /// field is still null; otherwise it returns -1.
        /// </summary>
        public int TransPt(double[,] dTrans, double[] dInPoint, ref double[] dOutPoint)
        {
            if (dTrans == RobotToVisionTrans)
            {
                vsTrans4x2(dTrans, dInPoint, ref dOutPoint);
            }
            else
            {
                if (dTrans == VisionToRobotTrans)
                {
                    vsTrans4x3(dTrans, dInPoint, ref dOutPoint);
                }
                else
                {
                    return -1;
                }
            }
            // 0 means a known matrix was applied.
            return 0;
        }
    }
}
