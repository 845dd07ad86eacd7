/*
 * Calibrates camera to robot from matched point pairs. The caller fills dImagePts (x, y per point)
 * and dRobotPts (x, y, z) for the count given at construction. DoIt then fits affine maps in both
 * directions, stores them in the two 4x4 matrices and reports the fit error. TransPt and TransLoc
 * map points and locations afterwards, but only through those two matrix objects, because TransPt
 * chooses its arithmetic by which of the two arrays it is handed.
 */
namespace ObmeRel
{
    using System;
    public class RobotVisionCalib
    {
        private int _iNumPts;

        public long _oCamImage;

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

        /// <summary>
        /// Rows 0 to 2 map image x, y to robot x, y, z as [a, b, 0, c], and row 3 stays zero.
        /// RobotToVisionTrans uses rows 0 and 1 the same way.
        /// </summary>
        public double[,] VisionToRobotTrans;
        public double[,] RobotToVisionTrans;

        /// <summary>
        /// iNumPts fixes the array sizes, and DoIt reads exactly that many rows.
        /// </summary>
        public RobotVisionCalib(long oCamImage, int iNumPts)
        {
            _oCamImage = oCamImage;
            _iNumPts = iNumPts;
            dImagePts = new double[iNumPts, 2];
            dRobotPts = new double[iNumPts, 3];
            dAngle0Vector = new double[2];
            dAngle90Vector = new double[2];
            dGoodAngle0Vector = new double[2];
            dGoodAngle90Vector = new double[2];
            VisionToRobotTrans = new double[4, 4];
            RobotToVisionTrans = new double[4, 4];
        }

        /// <summary>
        /// Fits the vision-to-robot transform (image mm x, y to robot x, y, z) and its inverse
        /// (robot x, y to image) by least squares over the point pairs; RMS and MaxError are the
        /// fit's errors in robot units. 0 when the points allow a fit.
        /// </summary>
        public int DoIt()
        {
            // Robot z goes into column 0 of its own array so it can be fitted against image x, y
            // the same way as robot x and y; column 1 stays 0.
            double[,] img = new double[_iNumPts, 2], rob = new double[_iNumPts, 2], robZ = new double[_iNumPts, 2];
            for (int i = 0; i < _iNumPts; i++)
            {
                img[i, 0] = dImagePts[i, 0];
                img[i, 1] = dImagePts[i, 1];
                rob[i, 0] = dRobotPts[i, 0];
                rob[i, 1] = dRobotPts[i, 1];
                robZ[i, 0] = dRobotPts[i, 2];
            }
            double[] ax, ay, az, bx, by, unused;
            // Fewer than three pairs, or any failed fit, returns -1 before either matrix is
            // touched. Each fit gives coefficients [a, b, c] that are used as out = a·x + b·y + c
            // for one output column. The second output of the z fit comes from the zero column and
            // is not used.
            if (_iNumPts < 3 || !Module1.Fit(img, rob, _iNumPts, out ax, out ay) || !Module1.Fit(rob, img, _iNumPts, out bx, out by)
                || !Module1.Fit(img, robZ, _iNumPts, out az, out unused))
            {
                return -1;
            }
            // Column 2 (input z) is zeroed, so the z given to TransPt never affects the result,
            // and the constant goes in column 3. For example, ax = [0, 1, 5] makes robot x = image
            // y + 5.
            double[][] rows = { ax, ay, az };
            for (int r = 0; r < 3; r++)
            {
                VisionToRobotTrans[r, 0] = rows[r][0];
                VisionToRobotTrans[r, 1] = rows[r][1];
                VisionToRobotTrans[r, 2] = 0;
                VisionToRobotTrans[r, 3] = rows[r][2];
            }
            double[][] back = { bx, by };
            for (int r = 0; r < 2; r++)
            {
                RobotToVisionTrans[r, 0] = back[r][0];
                RobotToVisionTrans[r, 1] = back[r][1];
                RobotToVisionTrans[r, 2] = 0;
                RobotToVisionTrans[r, 3] = back[r][2];
            }
            // The error for each point is the x-y distance between the mapped image point and the
            // robot point, and RMS is the root of the mean squared distance. Distances 0.3 and 0.4
            // give RMS √(0.25/2) ≈ 0.354 and MaxError 0.4.
            double sum = 0, max = 0;
            double[] p = new double[3];
            for (int i = 0; i < _iNumPts; i++)
            {
                TransPt(VisionToRobotTrans, new double[] { dImagePts[i, 0], dImagePts[i, 1], 0 }, ref p);
                double e = Math.Sqrt(Math.Pow(p[0] - dRobotPts[i, 0], 2) + Math.Pow(p[1] - dRobotPts[i, 1], 2));
                sum += e * e;
                max = Math.Max(max, e);
            }
            RMS = Math.Sqrt(sum / _iNumPts);
            MaxError = max;
            // The first two columns are the directions of the image x and y axes in robot
            // coordinates.
            dAngle0Vector[0] = VisionToRobotTrans[0, 0];
            dAngle0Vector[1] = VisionToRobotTrans[1, 0];
            dAngle90Vector[0] = VisionToRobotTrans[0, 1];
            dAngle90Vector[1] = VisionToRobotTrans[1, 1];
            return 0;
        }

        /// <summary>
        /// A location (x, y, z and yaw, pitch, roll in degrees) through the transform: the point as
        /// TransPt maps it; the vision angle (index 0), turned by the transform's rotation, comes out
        /// as the robot's roll (index 2).
        /// </summary>
        public int TransLoc(double[,] dTrans, double[] dInXyz, double[] dInTheta, double[] dOutXyz, double[] dOutTheta)
        {
            // A matrix other than the two this object owns makes TransPt return -1; that code is
            // passed on and the output angles are left unchanged.
            int iRetVal = TransPt(dTrans, dInXyz, ref dOutXyz);
            if (iRetVal != 0)
            {
                return iRetVal;
            }
            // Rotation of the image x axis in the robot frame: T[0,0] 0 and T[1,0] 1 give 90°, so
            // a vision angle of 10 becomes a roll of 100.
            double dTurn = Math.Atan2(dTrans[1, 0], dTrans[0, 0]) * 180 / Math.PI;
            // Copies up to three angles unchanged and then replaces index 2, so dInTheta needs at
            // least one element and dOutTheta at least three.
            for (int i = 0; i < 3 && i < dInTheta.Length && i < dOutTheta.Length; i++)
            {
                dOutTheta[i] = dInTheta[i];
            }
            dOutTheta[2] = dInTheta[0] + dTurn;
            return 0;
        }

        /// <summary>
        /// Applies rows 0 and 1 to x, y and z, so the input needs three elements, and sets the
        /// output z to 0. TransPt uses it for RobotToVisionTrans.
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
        /// Applies rows 0 to 2 to x and y only, ignoring column 2; TransPt uses it for
        /// VisionToRobotTrans. The output needs three elements.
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
        /// Chooses by reference, not by content: a copy of either matrix, even with equal values,
        /// returns -1. The output array is written in place.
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
            return 0;
        }
    }
}
