/*
 * Groups one camera's two name strings, number, width, height and integer enabled flag.
 */
using System;
using System.Windows.Forms;
using Microsoft.VisualC;

public struct VsTAGcameras
{
    public String MACname;
    public String IPname;
    public int iCamNum;
    public int iWidth;
    public int iHeight;
    public int yEnabled;
}
