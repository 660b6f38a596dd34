// Stand-in for the Accord.NET face detector (namespaces Accord.Vision.Detection and
// Accord.Vision.Detection.Cascades), written from its one caller, 021's
// ModObtenerFotoFaceDetection.ObtenerRectanguloImagen. It is a plain stand-in: it keeps the
// settings the caller makes and finds no face, so the caller keeps its fixed photo crop
// (the same crop it uses when the detector fails).
using System.Drawing;

namespace Accord.Vision.Detection
{
    /// <summary>How the detector walks the image.</summary>
    public enum ObjectDetectorSearchMode
    {
        Default = 0
    }

    /// <summary>Order in which window sizes are tried.</summary>
    public enum ObjectDetectorScalingMode
    {
        SmallerToGreater = 0
    }

    /// <summary>A trained cascade of Haar features; the stand-in holds none.</summary>
    public class HaarCascade
    {
    }

    /// <summary>Object detector over a Haar cascade.</summary>
    public class HaarObjectDetector
    {
        public HaarObjectDetector(HaarCascade cascade, int minSize)
        {
        }

        public ObjectDetectorSearchMode SearchMode { get; set; }
        public ObjectDetectorScalingMode ScalingMode { get; set; }
        public float ScalingFactor { get; set; } = 1.2F;
        public bool UseParallelProcessing { get; set; }
        public int Suppression { get; set; }

        /// <summary>Looks for objects in <paramref name="image"/>; the stand-in finds none.</summary>
        public Rectangle[] ProcessFrame(Bitmap image)
        {
            return new Rectangle[0];
        }
    }
}

namespace Accord.Vision.Detection.Cascades
{
    /// <summary>The frontal-face cascade.</summary>
    public class FaceHaarCascade : HaarCascade
    {
    }
}
