// Stand-in for the third-party MatrixLibrary (not available here): a dense matrix with the members that
// Rendalor.TestLibrary.Common's VNAHelper and the common test library's Common call. The arithmetic is handed on to MathNet.Numerics.
using MathNet.Numerics.LinearAlgebra;

namespace MatrixLibrary
{
    public class Matrix
    {
        private readonly Matrix<double> values;

        public Matrix(int rows, int cols) : this(Matrix<double>.Build.Dense(rows, cols)) { }

        private Matrix(Matrix<double> values) { this.values = values; }

        public double this[int row, int col]
        {
            get { return values[row, col]; }
            set { values[row, col] = value; }
        }

        public static Matrix Transpose(Matrix m) { return new Matrix(m.values.Transpose()); }

        public static Matrix Multiply(Matrix a, Matrix b) { return new Matrix(a.values * b.values); }

        public static Matrix Inverse(Matrix m) { return new Matrix(m.values.Inverse()); }
    }
}
