// Stand-in for the ZWCAD host API: ZwSoft.ZwCAD.Geometry (points, vectors, matrices) with real maths.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.CompilerServices;

namespace ZwSoft.ZwCAD.Geometry
{
    public class Tolerance
    {
        /// <summary>
        /// In this stub every Tolerance reports the fixed values 1e-10 for EqualPoint and 1e-12 for
        /// EqualVector. Global hands back a new instance with those values on each read, and the
        /// class offers no way to build one with other values. The host library's Tolerance can be
        /// constructed with caller-chosen vector and point tolerances, which can then be passed to
        /// IsEqualTo.
        /// </summary>
        public static Tolerance Global { get { return new Tolerance(); } }
        public double EqualPoint { get { return 1e-10; } }
        public double EqualVector { get { return 1e-12; } }
    }

    internal static class Fmt
    {
        internal static string N(double v) { return v.ToString("R", CultureInfo.InvariantCulture); }
    }

    public struct Point2d
    {
        private double x, y;
        public Point2d(double x, double y) { this.x = x; this.y = y; }
        public Point2d(double[] xy) { x = xy[0]; y = xy[1]; }
        public double X { get { return x; } }
        public double Y { get { return y; } }
        public static Point2d Origin { get { return new Point2d(0, 0); } }

        [IndexerName("Coordinate")]
        public double this[int i]
        {
            get { if (i == 0) return x; if (i == 1) return y; throw new IndexOutOfRangeException(); }
            set { if (i == 0) x = value; else if (i == 1) y = value; else throw new IndexOutOfRangeException(); }
        }

        public double GetDistanceTo(Point2d p) { return Math.Sqrt((p.x - x) * (p.x - x) + (p.y - y) * (p.y - y)); }
        public Vector2d GetVectorTo(Point2d p) { return new Vector2d(p.x - x, p.y - y); }
        public Point2d Add(Vector2d v) { return new Point2d(x + v.X, y + v.Y); }
        public Point2d Subtract(Vector2d v) { return new Point2d(x - v.X, y - v.Y); }
        public Vector2d GetAsVector() { return new Vector2d(x, y); }
        public double[] ToArray() { return new[] { x, y }; }
        public bool IsEqualTo(Point2d p) { return GetDistanceTo(p) < 1e-10; }
        public static Point2d operator +(Point2d p, Vector2d v) { return p.Add(v); }
        public static Point2d operator -(Point2d p, Vector2d v) { return p.Subtract(v); }
        public static Vector2d operator -(Point2d a, Point2d b) { return b.GetVectorTo(a); }
        public static bool operator ==(Point2d a, Point2d b) { return a.x == b.x && a.y == b.y; }
        public static bool operator !=(Point2d a, Point2d b) { return !(a == b); }
        public override bool Equals(object o) { return o is Point2d && this == (Point2d)o; }
        public override int GetHashCode() { return x.GetHashCode() ^ (y.GetHashCode() * 31); }
        public override string ToString() { return "(" + Fmt.N(x) + "," + Fmt.N(y) + ")"; }
    }

    public struct Vector2d
    {
        private double x, y;
        public Vector2d(double x, double y) { this.x = x; this.y = y; }
        public double X { get { return x; } }
        public double Y { get { return y; } }
        public static Vector2d XAxis { get { return new Vector2d(1, 0); } }
        public static Vector2d YAxis { get { return new Vector2d(0, 1); } }

        [IndexerName("Coordinate")]
        public double this[int i]
        {
            get { if (i == 0) return x; if (i == 1) return y; throw new IndexOutOfRangeException(); }
            set { if (i == 0) x = value; else if (i == 1) y = value; else throw new IndexOutOfRangeException(); }
        }

        public double Length { get { return Math.Sqrt(x * x + y * y); } }
        /// <summary>Angle from the X axis, 0..2π.</summary>
        public double Angle { get { double a = Math.Atan2(y, x); if (a < 0) a += 2 * Math.PI; return a; } }
        public Vector2d GetNormal() { double l = Length; return l == 0 ? this : new Vector2d(x / l, y / l); }
        public double GetAngleTo(Vector2d v)
        {
            double d = (x * v.x + y * v.y) / (Length * v.Length);
            return Math.Acos(Math.Max(-1, Math.Min(1, d)));
        }
        public double DotProduct(Vector2d v) { return x * v.x + y * v.y; }
        public Vector2d Negate() { return new Vector2d(-x, -y); }
        public static Vector2d operator *(Vector2d v, double f) { return new Vector2d(v.x * f, v.y * f); }
        public static Vector2d operator *(double f, Vector2d v) { return new Vector2d(v.x * f, v.y * f); }
        public static Vector2d operator +(Vector2d a, Vector2d b) { return new Vector2d(a.x + b.x, a.y + b.y); }
        public static Vector2d operator -(Vector2d a, Vector2d b) { return new Vector2d(a.x - b.x, a.y - b.y); }
        public static Vector2d operator -(Vector2d a) { return new Vector2d(-a.x, -a.y); }
        public static bool operator ==(Vector2d a, Vector2d b) { return a.x == b.x && a.y == b.y; }
        public static bool operator !=(Vector2d a, Vector2d b) { return !(a == b); }
        public override bool Equals(object o) { return o is Vector2d && this == (Vector2d)o; }
        public override int GetHashCode() { return x.GetHashCode() ^ (y.GetHashCode() * 31); }
        public override string ToString() { return "(" + Fmt.N(x) + "," + Fmt.N(y) + ")"; }
    }

    public struct Point3d
    {
        private double x, y, z;
        public Point3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; }
        public Point3d(double[] xyz) { x = xyz[0]; y = xyz[1]; z = xyz.Length > 2 ? xyz[2] : 0; }
        public double X { get { return x; } }
        public double Y { get { return y; } }
        public double Z { get { return z; } }
        public static Point3d Origin { get { return new Point3d(0, 0, 0); } }

        [IndexerName("Coordinate")]
        public double this[int i]
        {
            get { if (i == 0) return x; if (i == 1) return y; if (i == 2) return z; throw new IndexOutOfRangeException(); }
            set { if (i == 0) x = value; else if (i == 1) y = value; else if (i == 2) z = value; else throw new IndexOutOfRangeException(); }
        }

        public double DistanceTo(Point3d p) { return Math.Sqrt((p.x - x) * (p.x - x) + (p.y - y) * (p.y - y) + (p.z - z) * (p.z - z)); }
        public Vector3d GetVectorTo(Point3d p) { return new Vector3d(p.x - x, p.y - y, p.z - z); }
        public Vector3d GetAsVector() { return new Vector3d(x, y, z); }
        public Point3d Add(Vector3d v) { return new Point3d(x + v.X, y + v.Y, z + v.Z); }
        public Point3d Subtract(Vector3d v) { return new Point3d(x - v.X, y - v.Y, z - v.Z); }
        public Point3d MultiplyBy(double f) { return new Point3d(x * f, y * f, z * f); }
        public Point3d DivideBy(double f) { return new Point3d(x / f, y / f, z / f); }
        public Point3d TransformBy(Matrix3d m) { return m.Apply(this); }
        public Point2d Convert2d() { return new Point2d(x, y); }
        public double[] ToArray() { return new[] { x, y, z }; }
        public bool IsEqualTo(Point3d p) { return DistanceTo(p) < 1e-10; }
        public bool IsEqualTo(Point3d p, Tolerance t) { return DistanceTo(p) <= t.EqualPoint; }
        public static Point3d operator +(Point3d p, Vector3d v) { return p.Add(v); }
        public static Point3d operator -(Point3d p, Vector3d v) { return p.Subtract(v); }
        public static Vector3d operator -(Point3d a, Point3d b) { return b.GetVectorTo(a); }
        public static Point3d operator *(Matrix3d m, Point3d p) { return m.Apply(p); }
        public static bool operator ==(Point3d a, Point3d b) { return a.x == b.x && a.y == b.y && a.z == b.z; }
        public static bool operator !=(Point3d a, Point3d b) { return !(a == b); }
        public override bool Equals(object o) { return o is Point3d && this == (Point3d)o; }
        public override int GetHashCode() { return x.GetHashCode() ^ (y.GetHashCode() * 31) ^ (z.GetHashCode() * 17); }
        public override string ToString() { return "(" + Fmt.N(x) + "," + Fmt.N(y) + "," + Fmt.N(z) + ")"; }
    }

    public struct Vector3d
    {
        private double x, y, z;
        public Vector3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; }
        public Vector3d(double[] xyz) { x = xyz[0]; y = xyz[1]; z = xyz.Length > 2 ? xyz[2] : 0; }
        public double X { get { return x; } }
        public double Y { get { return y; } }
        public double Z { get { return z; } }
        public static Vector3d XAxis { get { return new Vector3d(1, 0, 0); } }
        public static Vector3d YAxis { get { return new Vector3d(0, 1, 0); } }
        public static Vector3d ZAxis { get { return new Vector3d(0, 0, 1); } }

        [IndexerName("Coordinate")]
        public double this[int i]
        {
            get { if (i == 0) return x; if (i == 1) return y; if (i == 2) return z; throw new IndexOutOfRangeException(); }
            set { if (i == 0) x = value; else if (i == 1) y = value; else if (i == 2) z = value; else throw new IndexOutOfRangeException(); }
        }

        public double Length { get { return Math.Sqrt(x * x + y * y + z * z); } }
        public bool IsZeroLength() { return Length < 1e-12; }
        public Vector3d GetNormal() { double l = Length; return l == 0 ? this : new Vector3d(x / l, y / l, z / l); }
        public double DotProduct(Vector3d v) { return x * v.x + y * v.y + z * v.z; }
        public Vector3d CrossProduct(Vector3d v) { return new Vector3d(y * v.z - z * v.y, z * v.x - x * v.z, x * v.y - y * v.x); }
        /// <summary>Unsigned angle 0..π.</summary>
        public double GetAngleTo(Vector3d v)
        {
            double l = Length * v.Length;
            if (l == 0) return 0;
            double d = DotProduct(v) / l;
            return Math.Acos(Math.Max(-1, Math.Min(1, d)));
        }
        /// <summary>Angle 0..2π measured counter-clockwise about the reference axis.</summary>
        public double GetAngleTo(Vector3d v, Vector3d referenceVector)
        {
            double a = GetAngleTo(v);
            if (CrossProduct(v).DotProduct(referenceVector) < 0) a = 2 * Math.PI - a;
            return a;
        }
        public Vector3d Negate() { return new Vector3d(-x, -y, -z); }
        public Vector3d MultiplyBy(double f) { return new Vector3d(x * f, y * f, z * f); }
        public Vector3d DivideBy(double f) { return new Vector3d(x / f, y / f, z / f); }
        public Vector3d Add(Vector3d v) { return new Vector3d(x + v.x, y + v.y, z + v.z); }
        public Vector3d Subtract(Vector3d v) { return new Vector3d(x - v.x, y - v.y, z - v.z); }
        public Vector3d TransformBy(Matrix3d m) { return m.ApplyVector(this); }
        public Vector3d RotateBy(double angle, Vector3d axis) { return Matrix3d.Rotation(angle, axis, Point3d.Origin).ApplyVector(this); }
        public Vector3d GetPerpendicularVector()
        {
            Vector3d a = Math.Abs(x) < 1.0 / 64 && Math.Abs(y) < 1.0 / 64 ? YAxis.CrossProduct(this) : ZAxis.CrossProduct(this);
            return a.GetNormal();
        }
        public bool IsParallelTo(Vector3d v) { return CrossProduct(v).Length <= 1e-10 * Length * v.Length; }
        public bool IsPerpendicularTo(Vector3d v) { return Math.Abs(DotProduct(v)) <= 1e-10 * Length * v.Length; }
        public bool IsEqualTo(Vector3d v) { return Subtract(v).Length < 1e-12; }
        public Vector2d Convert2d() { return new Vector2d(x, y); }
        public double[] ToArray() { return new[] { x, y, z }; }
        public static Vector3d operator *(Vector3d v, double f) { return v.MultiplyBy(f); }
        public static Vector3d operator *(double f, Vector3d v) { return v.MultiplyBy(f); }
        public static Vector3d operator /(Vector3d v, double f) { return v.DivideBy(f); }
        public static Vector3d operator *(Matrix3d m, Vector3d v) { return m.ApplyVector(v); }
        public static Vector3d operator +(Vector3d a, Vector3d b) { return a.Add(b); }
        public static Vector3d operator -(Vector3d a, Vector3d b) { return a.Subtract(b); }
        public static Vector3d operator -(Vector3d a) { return a.Negate(); }
        public static bool operator ==(Vector3d a, Vector3d b) { return a.x == b.x && a.y == b.y && a.z == b.z; }
        public static bool operator !=(Vector3d a, Vector3d b) { return !(a == b); }
        public override bool Equals(object o) { return o is Vector3d && this == (Vector3d)o; }
        public override int GetHashCode() { return x.GetHashCode() ^ (y.GetHashCode() * 31) ^ (z.GetHashCode() * 17); }
        public override string ToString() { return "(" + Fmt.N(x) + "," + Fmt.N(y) + "," + Fmt.N(z) + ")"; }
    }

    public struct Scale3d
    {
        private double x, y, z;
        private bool set;
        public Scale3d(double factor) { x = y = z = factor; set = true; }
        public Scale3d(double x, double y, double z) { this.x = x; this.y = y; this.z = z; set = true; }
        public double X { get { return set ? x : 1; } }
        public double Y { get { return set ? y : 1; } }
        public double Z { get { return set ? z : 1; } }
        [IndexerName("Item")]
        public double this[int i]
        {
            get { if (i == 0) return X; if (i == 1) return Y; if (i == 2) return Z; throw new IndexOutOfRangeException(); }
            set { if (!set) { x = y = z = 1; set = true; } if (i == 0) x = value; else if (i == 1) y = value; else if (i == 2) z = value; else throw new IndexOutOfRangeException(); }
        }
        public bool IsProportional() { return X == Y && Y == Z; }
        public static bool operator ==(Scale3d a, Scale3d b) { return a.X == b.X && a.Y == b.Y && a.Z == b.Z; }
        public static bool operator !=(Scale3d a, Scale3d b) { return !(a == b); }
        public override bool Equals(object o) { return o is Scale3d && this == (Scale3d)o; }
        public override int GetHashCode() { return X.GetHashCode() ^ (Y.GetHashCode() * 31); }
        public override string ToString() { return "(" + Fmt.N(X) + "," + Fmt.N(Y) + "," + Fmt.N(Z) + ")"; }
    }

    public struct CoordinateSystem3d
    {
        private Point3d origin;
        private Vector3d xaxis, yaxis, zaxis;
        public CoordinateSystem3d(Point3d origin, Vector3d xAxis, Vector3d yAxis)
        {
            this.origin = origin; xaxis = xAxis; yaxis = yAxis; zaxis = xAxis.CrossProduct(yAxis).GetNormal();
        }
        internal CoordinateSystem3d(Point3d o, Vector3d x, Vector3d y, Vector3d z) { origin = o; xaxis = x; yaxis = y; zaxis = z; }
        public Point3d Origin { get { return origin; } }
        public Vector3d Xaxis { get { return xaxis; } }
        public Vector3d Yaxis { get { return yaxis; } }
        public Vector3d Zaxis { get { return zaxis; } }
    }

    /// <summary>4x4 homogeneous transformation, row-major, applied to column vectors (p' = M·p).</summary>
    public struct Matrix3d
    {
        private double[] m; // null = identity

        internal Matrix3d(double[] values) { m = values; }
        private double[] V { get { return m ?? IdentityArray(); } }
        private static double[] IdentityArray() { return new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 }; }

        public static Matrix3d Identity { get { return new Matrix3d(IdentityArray()); } }

        [IndexerName("Item")]
        public double this[int row, int column]
        {
            get { return V[row * 4 + column]; }
            set { if (m == null) m = IdentityArray(); m[row * 4 + column] = value; }
        }

        public double[] ToArray() { return (double[])V.Clone(); }

        internal Point3d Apply(Point3d p)
        {
            double[] a = V;
            double x = a[0] * p.X + a[1] * p.Y + a[2] * p.Z + a[3];
            double y = a[4] * p.X + a[5] * p.Y + a[6] * p.Z + a[7];
            double z = a[8] * p.X + a[9] * p.Y + a[10] * p.Z + a[11];
            double w = a[12] * p.X + a[13] * p.Y + a[14] * p.Z + a[15];
            if (w != 1 && w != 0) { x /= w; y /= w; z /= w; }
            return new Point3d(x, y, z);
        }

        internal Vector3d ApplyVector(Vector3d v)
        {
            double[] a = V;
            return new Vector3d(a[0] * v.X + a[1] * v.Y + a[2] * v.Z,
                                a[4] * v.X + a[5] * v.Y + a[6] * v.Z,
                                a[8] * v.X + a[9] * v.Y + a[10] * v.Z);
        }

        public static Matrix3d operator *(Matrix3d a, Matrix3d b)
        {
            double[] x = a.V, y = b.V, r = new double[16];
            for (int i = 0; i < 4; i++)
                for (int j = 0; j < 4; j++)
                {
                    double s = 0;
                    for (int k = 0; k < 4; k++) s += x[i * 4 + k] * y[k * 4 + j];
                    r[i * 4 + j] = s;
                }
            return new Matrix3d(r);
        }

        public Matrix3d PreMultiplyBy(Matrix3d left) { return left * this; }
        public Matrix3d PostMultiplyBy(Matrix3d right) { return this * right; }

        public static Matrix3d Displacement(Vector3d v)
        {
            double[] r = IdentityArray();
            r[3] = v.X; r[7] = v.Y; r[11] = v.Z;
            return new Matrix3d(r);
        }

        public static Matrix3d Scaling(double factor, Point3d center)
        {
            double[] r = IdentityArray();
            r[0] = r[5] = r[10] = factor;
            r[3] = center.X * (1 - factor); r[7] = center.Y * (1 - factor); r[11] = center.Z * (1 - factor);
            return new Matrix3d(r);
        }

        /// <summary>Rotation by angle (radians, right-hand rule) about the axis through center.</summary>
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d center)
        {
            Vector3d u = axis.GetNormal();
            double c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c;
            double x = u.X, y = u.Y, z = u.Z;
            double[] r = IdentityArray();
            r[0] = t * x * x + c; r[1] = t * x * y - s * z; r[2] = t * x * z + s * y;
            r[4] = t * x * y + s * z; r[5] = t * y * y + c; r[6] = t * y * z - s * x;
            r[8] = t * x * z - s * y; r[9] = t * y * z + s * x; r[10] = t * z * z + c;
            Matrix3d rot = new Matrix3d(r);
            return Displacement(center.GetAsVector()) * rot * Displacement(center.GetAsVector().Negate());
        }

        /// <summary>Reflection about the point (point mirror).</summary>
        public static Matrix3d Mirroring(Point3d point)
        {
            return Scaling(-1, point);
        }

        /// <summary>Reflection about a line (in 3D: the plane through the line perpendicular to Z is not meant; this mirrors
        /// in the plane that contains the line and the Z axis, as the 2D MIRROR command does).</summary>
        public static Matrix3d Mirroring(Line3d line)
        {
            Vector3d d = line.Direction;
            Vector3d n = d.CrossProduct(Vector3d.ZAxis);
            if (n.IsZeroLength()) n = d.GetPerpendicularVector();
            return Mirroring(new Plane(line.StartPoint, n));
        }

        public static Matrix3d Mirroring(Plane plane)
        {
            Vector3d n = plane.Normal.GetNormal();
            Point3d p = plane.PointOnPlane;
            double[] r = IdentityArray();
            r[0] = 1 - 2 * n.X * n.X; r[1] = -2 * n.X * n.Y; r[2] = -2 * n.X * n.Z;
            r[4] = -2 * n.Y * n.X; r[5] = 1 - 2 * n.Y * n.Y; r[6] = -2 * n.Y * n.Z;
            r[8] = -2 * n.Z * n.X; r[9] = -2 * n.Z * n.Y; r[10] = 1 - 2 * n.Z * n.Z;
            Matrix3d refl = new Matrix3d(r);
            return Displacement(p.GetAsVector()) * refl * Displacement(p.GetAsVector().Negate());
        }

        /// <summary>Maps coordinates given in system 1 (from) onto system 2 (to): a point with coordinates c in
        /// system 1 ends at the point with the same coordinates c in system 2.</summary>
        public static Matrix3d AlignCoordinateSystem(Point3d fromOrigin, Vector3d fromXAxis, Vector3d fromYAxis, Vector3d fromZAxis,
                                                     Point3d toOrigin, Vector3d toXAxis, Vector3d toYAxis, Vector3d toZAxis)
        {
            Matrix3d from = CoordinateSystemToWorld(fromOrigin, fromXAxis, fromYAxis, fromZAxis);
            Matrix3d to = CoordinateSystemToWorld(toOrigin, toXAxis, toYAxis, toZAxis);
            return to * from.Inverse();
        }

        internal static Matrix3d CoordinateSystemToWorld(Point3d o, Vector3d x, Vector3d y, Vector3d z)
        {
            return new Matrix3d(new double[] { x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1 });
        }

        /// <summary>Plane coordinates (the arbitrary-axis system of the normal, origin at the world origin) to world.</summary>
        public static Matrix3d PlaneToWorld(Vector3d normal)
        {
            Vector3d n = normal.GetNormal();
            Vector3d ax = Math.Abs(n.X) < 1.0 / 64 && Math.Abs(n.Y) < 1.0 / 64
                ? Vector3d.YAxis.CrossProduct(n).GetNormal()
                : Vector3d.ZAxis.CrossProduct(n).GetNormal();
            Vector3d ay = n.CrossProduct(ax).GetNormal();
            return CoordinateSystemToWorld(Point3d.Origin, ax, ay, n);
        }

        public static Matrix3d PlaneToWorld(Plane plane)
        {
            return Displacement(plane.PointOnPlane.GetAsVector()) * PlaneToWorld(plane.Normal);
        }

        public static Matrix3d WorldToPlane(Vector3d normal) { return PlaneToWorld(normal).Inverse(); }
        public static Matrix3d WorldToPlane(Plane plane) { return PlaneToWorld(plane).Inverse(); }

        public Matrix3d Inverse()
        {
            double[] a = V;
            double[] inv = new double[16];
            inv[0] = a[5] * a[10] * a[15] - a[5] * a[11] * a[14] - a[9] * a[6] * a[15] + a[9] * a[7] * a[14] + a[13] * a[6] * a[11] - a[13] * a[7] * a[10];
            inv[4] = -a[4] * a[10] * a[15] + a[4] * a[11] * a[14] + a[8] * a[6] * a[15] - a[8] * a[7] * a[14] - a[12] * a[6] * a[11] + a[12] * a[7] * a[10];
            inv[8] = a[4] * a[9] * a[15] - a[4] * a[11] * a[13] - a[8] * a[5] * a[15] + a[8] * a[7] * a[13] + a[12] * a[5] * a[11] - a[12] * a[7] * a[9];
            inv[12] = -a[4] * a[9] * a[14] + a[4] * a[10] * a[13] + a[8] * a[5] * a[14] - a[8] * a[6] * a[13] - a[12] * a[5] * a[10] + a[12] * a[6] * a[9];
            inv[1] = -a[1] * a[10] * a[15] + a[1] * a[11] * a[14] + a[9] * a[2] * a[15] - a[9] * a[3] * a[14] - a[13] * a[2] * a[11] + a[13] * a[3] * a[10];
            inv[5] = a[0] * a[10] * a[15] - a[0] * a[11] * a[14] - a[8] * a[2] * a[15] + a[8] * a[3] * a[14] + a[12] * a[2] * a[11] - a[12] * a[3] * a[10];
            inv[9] = -a[0] * a[9] * a[15] + a[0] * a[11] * a[13] + a[8] * a[1] * a[15] - a[8] * a[3] * a[13] - a[12] * a[1] * a[11] + a[12] * a[3] * a[9];
            inv[13] = a[0] * a[9] * a[14] - a[0] * a[10] * a[13] - a[8] * a[1] * a[14] + a[8] * a[2] * a[13] + a[12] * a[1] * a[10] - a[12] * a[2] * a[9];
            inv[2] = a[1] * a[6] * a[15] - a[1] * a[7] * a[14] - a[5] * a[2] * a[15] + a[5] * a[3] * a[14] + a[13] * a[2] * a[7] - a[13] * a[3] * a[6];
            inv[6] = -a[0] * a[6] * a[15] + a[0] * a[7] * a[14] + a[4] * a[2] * a[15] - a[4] * a[3] * a[14] - a[12] * a[2] * a[7] + a[12] * a[3] * a[6];
            inv[10] = a[0] * a[5] * a[15] - a[0] * a[7] * a[13] - a[4] * a[1] * a[15] + a[4] * a[3] * a[13] + a[12] * a[1] * a[7] - a[12] * a[3] * a[5];
            inv[14] = -a[0] * a[5] * a[14] + a[0] * a[6] * a[13] + a[4] * a[1] * a[14] - a[4] * a[2] * a[13] - a[12] * a[1] * a[6] + a[12] * a[2] * a[5];
            inv[3] = -a[1] * a[6] * a[11] + a[1] * a[7] * a[10] + a[5] * a[2] * a[11] - a[5] * a[3] * a[10] - a[9] * a[2] * a[7] + a[9] * a[3] * a[6];
            inv[7] = a[0] * a[6] * a[11] - a[0] * a[7] * a[10] - a[4] * a[2] * a[11] + a[4] * a[3] * a[10] + a[8] * a[2] * a[7] - a[8] * a[3] * a[6];
            inv[11] = -a[0] * a[5] * a[11] + a[0] * a[7] * a[9] + a[4] * a[1] * a[11] - a[4] * a[3] * a[9] - a[8] * a[1] * a[7] + a[8] * a[3] * a[5];
            inv[15] = a[0] * a[5] * a[10] - a[0] * a[6] * a[9] - a[4] * a[1] * a[10] + a[4] * a[2] * a[9] + a[8] * a[1] * a[6] - a[8] * a[2] * a[5];
            double det = a[0] * inv[0] + a[1] * inv[4] + a[2] * inv[8] + a[3] * inv[12];
            if (det == 0) throw new ZwSoft.ZwCAD.Runtime.Exception(ZwSoft.ZwCAD.Runtime.ErrorStatus.InvalidInput, "singular matrix");
            for (int i = 0; i < 16; i++) inv[i] /= det;
            return new Matrix3d(inv);
        }

        public Matrix3d Transpose()
        {
            double[] a = V, r = new double[16];
            for (int i = 0; i < 4; i++) for (int j = 0; j < 4; j++) r[j * 4 + i] = a[i * 4 + j];
            return new Matrix3d(r);
        }

        /// <summary>Determinant of the upper 3x3 part (negative for a mirroring).</summary>
        public double Det3()
        {
            double[] a = V;
            return a[0] * (a[5] * a[10] - a[6] * a[9]) - a[1] * (a[4] * a[10] - a[6] * a[8]) + a[2] * (a[4] * a[9] - a[5] * a[8]);
        }

        public CoordinateSystem3d CoordinateSystem3d
        {
            get
            {
                double[] a = V;
                return new CoordinateSystem3d(new Point3d(a[3], a[7], a[11]), new Vector3d(a[0], a[4], a[8]),
                                              new Vector3d(a[1], a[5], a[9]), new Vector3d(a[2], a[6], a[10]));
            }
        }

        public Vector3d Translation { get { double[] a = V; return new Vector3d(a[3], a[7], a[11]); } }
        public double GetScale() { return ApplyVector(Vector3d.XAxis).Length; }
        public bool IsEqualTo(Matrix3d o)
        {
            double[] a = V, b = o.V;
            for (int i = 0; i < 16; i++) if (Math.Abs(a[i] - b[i]) > 1e-10) return false;
            return true;
        }
        public static bool operator ==(Matrix3d a, Matrix3d b) { return a.IsEqualTo(b); }
        public static bool operator !=(Matrix3d a, Matrix3d b) { return !a.IsEqualTo(b); }
        public override bool Equals(object o) { return o is Matrix3d && IsEqualTo((Matrix3d)o); }
        public override int GetHashCode() { return 0; }
        public override string ToString()
        {
            double[] a = V;
            var parts = new List<string>();
            for (int i = 0; i < 4; i++) parts.Add("(" + Fmt.N(a[i * 4]) + "," + Fmt.N(a[i * 4 + 1]) + "," + Fmt.N(a[i * 4 + 2]) + "," + Fmt.N(a[i * 4 + 3]) + ")");
            return "(" + string.Join(",", parts) + ")";
        }
    }

    public class Plane
    {
        public Plane() : this(Point3d.Origin, Vector3d.ZAxis) { }
        public Plane(Point3d origin, Vector3d normal) { PointOnPlane = origin; Normal = normal.GetNormal(); }
        public Point3d PointOnPlane { get; private set; }
        public Vector3d Normal { get; private set; }
    }

    public class Line3d
    {
        public Line3d(Point3d start, Point3d end) { StartPoint = start; EndPoint = end; }
        public Point3d StartPoint { get; private set; }
        public Point3d EndPoint { get; private set; }
        public Vector3d Direction { get { return StartPoint.GetVectorTo(EndPoint).GetNormal(); } }
    }

    public class Point2dCollection : IEnumerable
    {
        private readonly List<Point2d> items = new List<Point2d>();
        public Point2dCollection() { }
        public Point2dCollection(Point2d[] points) { items.AddRange(points); }
        public int Add(Point2d p) { items.Add(p); return items.Count - 1; }
        public int Count { get { return items.Count; } }
        public Point2d this[int i] { get { return items[i]; } set { items[i] = value; } }
        public void Clear() { items.Clear(); }
        public void RemoveAt(int i) { items.RemoveAt(i); }
        public Point2d[] ToArray() { return items.ToArray(); }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }

    public class Point3dCollection : IEnumerable
    {
        private readonly List<Point3d> items = new List<Point3d>();
        public Point3dCollection() { }
        public Point3dCollection(Point3d[] points) { items.AddRange(points); }
        public int Add(Point3d p) { items.Add(p); return items.Count - 1; }
        public int Count { get { return items.Count; } }
        public Point3d this[int i] { get { return items[i]; } set { items[i] = value; } }
        public void Clear() { items.Clear(); }
        public void RemoveAt(int i) { items.RemoveAt(i); }
        public bool Contains(Point3d p) { return items.Contains(p); }
        public Point3d[] ToArray() { return items.ToArray(); }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
    }
}
