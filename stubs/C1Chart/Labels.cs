// Stand-in for ComponentOne C1.Win.C1Chart: chart labels, legend and titles.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace C1.Win.C1Chart
{
    /// <summary>
    /// Holds the chart's labels, legend and titles as plain property bags. Adding, removing or
    /// clearing labels, and setting a title's Text or Visible, call the owning chart's Changed.
    /// Setting a Label or Legend property notifies nothing.
    /// </summary>
    public class ChartLabels
    {
        internal ChartLabels(C1Chart chart) { LabelsCollection = new LabelsCollection(chart); }
        public LabelsCollection LabelsCollection { get; }
        public Style DefaultLabelStyle { get; } = new Style();
        public bool Visible { get; set; } = true;
        public Label this[int index] => LabelsCollection[index];
    }

    public class LabelsCollection : IEnumerable
    {
        private readonly C1Chart _chart;
        private readonly List<Label> _labels = new List<Label>();
        internal LabelsCollection(C1Chart chart) { _chart = chart; }

        public Label this[int index] => _labels[index];
        public int Count => _labels.Count;
        public Label AddNewLabel() { var l = new Label(); _labels.Add(l); _chart?.Changed(); return l; }
        public void Remove(Label label) { _labels.Remove(label); _chart?.Changed(); }
        public void RemoveAt(int index) { _labels.RemoveAt(index); _chart?.Changed(); }
        public void Clear() { _labels.Clear(); _chart?.Changed(); }
        public IEnumerator GetEnumerator() => _labels.GetEnumerator();
    }

    public class AttachMethodData
    {
        public int GroupIndex { get; set; }
        public int SeriesIndex { get; set; }
        public int PointIndex { get; set; }
        public double X { get; set; }
        public double Y { get; set; }
    }

    /// <summary>A text placed on the chart at a pixel, a data point or a data coordinate.</summary>
    public class Label
    {
        public string Text { get; set; } = "";
        public string Name { get; set; } = "";
        public bool Visible { get; set; } = true;
        public bool Connected { get; set; }
        public LabelCompassEnum Compass { get; set; } = LabelCompassEnum.North;
        public AttachMethodEnum AttachMethod { get; set; } = AttachMethodEnum.Coordinate;
        public AttachMethodData AttachMethodData { get; } = new AttachMethodData();
        public int Offset { get; set; }
        public Style Style { get; } = new Style();
        public object Tag { get; set; }
    }

    public class Legend
    {
        public bool Visible { get; set; }
        public string Text { get; set; } = "";
        public CompassEnum Compass { get; set; } = CompassEnum.East;
        public LegendOrientationEnum Orientation { get; set; } = LegendOrientationEnum.Vertical;
        public Style Style { get; private set; } = new Style();
        public void ResetStyle() => Style = new Style();
    }

    /// <summary>Header or footer text.</summary>
    public class Title
    {
        private readonly C1Chart _chart;
        private string _text = "";
        private bool _visible;
        internal Title(C1Chart chart, CompassEnum compass) { _chart = chart; Compass = compass; }

        public string Name { get; set; } = "";
        public string Text { get => _text; set { _text = value ?? ""; _chart?.Changed(); } }
        public bool Visible { get => _visible; set { _visible = value; _chart?.Changed(); } }
        public CompassEnum Compass { get; set; }
        /// <summary>Top-left corner in pixels; (-1, -1) places it by Compass.</summary>
        public Point Location { get; set; } = new Point(-1, -1);
        public Style Style { get; } = new Style();
    }
}
