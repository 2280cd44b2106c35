// Stand-in for the host's DSCGEOMCOMLib type library: Matrix3d, an affine transform held as a 4x4
// matrix acting on column vectors. A coordinate system's matrix maps its local coordinates to
// model coordinates (columns: X axis, Y axis, Z axis, origin). `new Matrix3d()` is the identity.
using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;

namespace DSCGEOMCOMLib
{
    [ComImport, Guid("2ED00100-3583-4C36-929B-F7E0C0484B09"), CoClass(typeof(Matrix3dClass))]
    public partial interface Matrix3d : IMatrix3d
    {
    }

    public partial class Matrix3dClass : Matrix3d
    {
        // Row-major elements m[row, column].
        internal readonly double[,] m = new double[4, 4];

        public Matrix3dClass()
        {
            for (int i = 0; i < 4; i++)
                m[i, i] = 1.0;
        }

        internal static Matrix3dClass Of(IMatrix3d matrix)
        {
            return (Matrix3dClass)matrix;
        }

        // The matrix with the given axes and origin as its columns.
        internal static Matrix3dClass FromColumns(double[] xAxis, double[] yAxis, double[] zAxis, double[] origin)
        {
            var r = new Matrix3dClass();
            for (int i = 0; i < 3; i++)
            {
                r.m[i, 0] = xAxis[i];
                r.m[i, 1] = yAxis[i];
                r.m[i, 2] = zAxis[i];
                r.m[i, 3] = origin[i];
            }
            return r;
        }

        internal double[] Column(int j)
        {
            return new[] { m[0, j], m[1, j], m[2, j] };
        }

        internal double[] TransformPoint(double[] p)
        {
            double[] r = TransformVector(p);
            return new[] { r[0] + m[0, 3], r[1] + m[1, 3], r[2] + m[2, 3] };
        }

        internal double[] TransformVector(double[] v)
        {
            var r = new double[3];
            for (int i = 0; i < 3; i++)
                r[i] = m[i, 0] * v[0] + m[i, 1] * v[1] + m[i, 2] * v[2];
            return r;
        }

        internal Matrix3dClass Times(Matrix3dClass other)
        {
            var r = new Matrix3dClass();
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                {
                    double s = 0.0;
                    for (int k = 0; k < 4; k++)
                        s += m[i, k] * other.m[k, j];
                    r.m[i, j] = s;
                }
            return r;
        }

        // The inverse transform, as a new matrix (Gauss-Jordan elimination with partial pivoting).
        public Matrix3d Inverse()
        {
            var a = (double[,])m.Clone();
            var r = new Matrix3dClass();
            for (int col = 0; col < 4; col++)
            {
                int pivot = col;
                for (int row = col + 1; row < 4; row++)
                    if (Math.Abs(a[row, col]) > Math.Abs(a[pivot, col]))
                        pivot = row;
                if (Math.Abs(a[pivot, col]) < 1e-15)
                    throw new InvalidOperationException("The matrix is singular and has no inverse.");
                for (int k = 0; k < 4; k++)
                {
                    double t = a[col, k]; a[col, k] = a[pivot, k]; a[pivot, k] = t;
                    t = r.m[col, k]; r.m[col, k] = r.m[pivot, k]; r.m[pivot, k] = t;
                }
                double f = a[col, col];
                for (int k = 0; k < 4; k++)
                {
                    a[col, k] /= f;
                    r.m[col, k] /= f;
                }
                for (int row = 0; row < 4; row++)
                {
                    if (row == col || a[row, col] == 0.0)
                        continue;
                    double g = a[row, col];
                    for (int k = 0; k < 4; k++)
                    {
                        a[row, k] -= g * a[col, k];
                        r.m[row, k] -= g * r.m[col, k];
                    }
                }
            }
            return r;
        }
    }
}
