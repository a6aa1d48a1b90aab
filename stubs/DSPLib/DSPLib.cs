// Stand-in for DSPLib (FFT, window functions and dB conversion), which NuGet does not serve: a
// small working replacement with the members the logger's ExtIO spectrum calls, handing the FFT on to
// NuGet's FftSharp.
using System;
using System.Numerics;

namespace DSPLib
{
    /// <summary>Forward FFT of N samples plus zero padding, scaled by 1/N; NuGet's FftSharp when the length is a power of two, else a plain DFT.</summary>
    public class FFT
    {
        uint length, zeros;

        public void Initialize(uint inputDataLength, uint zeroPaddingLength = 0)
        {
            length = inputDataLength;
            zeros = zeroPaddingLength;
        }

        public Complex[] Execute(Complex[] timeSeries)
        {
            int n = (int)(length + zeros);
            var data = new Complex[n];
            Array.Copy(timeSeries, data, Math.Min(timeSeries.Length, (int)length));
            if ((n & (n - 1)) == 0) FftSharp.FFT.Forward(data); else data = Dft(data);
            double scale = length == 0 ? 1 : 1.0 / length;
            for (int i = 0; i < n; i++) data[i] *= scale;
            return data;
        }

        static Complex[] Dft(Complex[] a)
        {
            int n = a.Length;
            var result = new Complex[n];
            for (int k = 0; k < n; k++)
                for (int t = 0; t < n; t++)
                    result[k] += a[t] * Complex.FromPolarCoordinates(1, -2 * Math.PI * k * t / n);
            return result;
        }
    }

    public class DSP
    {
        public static class Window
        {
            public enum Type { Rectangular, Hamming }

            public static double[] Coefficients(Type windowType, uint points)
            {
                var w = new double[points];
                for (int i = 0; i < points; i++)
                    w[i] = windowType == Type.Hamming && points > 1 ? 0.54 - 0.46 * Math.Cos(2 * Math.PI * i / (points - 1)) : 1.0;
                return w;
            }

            public static class ScaleFactor
            {
                /// <summary>Gain that restores a sine's amplitude after windowing: N / sum of the coefficients.</summary>
                public static double Signal(double[] windowCoefficients)
                {
                    double sum = 0;
                    foreach (double c in windowCoefficients) sum += c;
                    return sum == 0 ? 1 : windowCoefficients.Length / sum;
                }
            }
        }

        public static class ConvertComplex
        {
            /// <summary>20·log10 of each magnitude (dBV); a zero gives -400 dB rather than minus infinity.</summary>
            public static double[] ToMagnitudeDBV(Complex[] values)
            {
                var result = new double[values.Length];
                for (int i = 0; i < values.Length; i++)
                {
                    double m = values[i].Magnitude;
                    result[i] = m > 0 ? 20 * Math.Log10(m) : -400;
                }
                return result;
            }
        }
    }
}
