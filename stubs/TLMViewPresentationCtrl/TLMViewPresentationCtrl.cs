// Stand-in for the ActiveX timeline-chart control (ProgId TLMVIEWPRESENTATION.TLMViewPresentationCtrl.1),
// which can't be had here. It stands for a renderer: it draws nothing, but reads timeline files for
// real and keeps the state that the add-in sets, which ToString describes in one line.
//
// Its timeline file is plain text: a first line "TLM <version>", then one line a chart, with the
// chart id, the bookmark name and 1 or 0 for in the playlist or not, separated by tabs:
//
//     TLM 400
//     1	Arrival	1
//     2	Hearing	0
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using TLMVIEWPRESENTATIONLib;

namespace TLMViewPresentationCtrl
{
    [ProgId("TLMVIEWPRESENTATION.TLMViewPresentationCtrl.1")]
    public class TLMViewPresentationCtrl : _DTLMViewPresentation
    {
        /// <summary>The newest file version that this control reads.</summary>
        public const int ControlVersion = 400;

        private const sbyte True = -1;
        private const sbyte False = 0;

        private class Chart
        {
            public int Id;
            public string Name;
            public bool InPlayList;
        }

        private string _file = string.Empty;
        private List<Chart> _charts = new List<Chart>();
        private int _chartId;
        private string _drawMode = "BOOKMARK";
        private string _focusEffect = string.Empty;
        private string _stepMode = string.Empty;
        private bool _broken;
        private bool _fileMissing;
        private int _parentWnd;
        private int _focusWnd;
        private int _staticImage;
        private Chart _openChart;

        /// <summary>The lines of a file, none where it can't be read.</summary>
        private static string[] ReadLines(string file)
        {
            try
            {
                return File.ReadAllLines(file);
            }
            catch (Exception)
            {
                // A file that can't be read is no timeline file.
                return new string[0];
            }
        }

        /// <summary>The version in the first line, or null where it is not "TLM version".</summary>
        private static int? Version(string[] lines)
        {
            string[] first = lines.Length > 0 ? lines[0].Split(' ') : new string[0];
            int version;
            return first.Length == 2 && first[0] == "TLM" && int.TryParse(first[1], out version) ? version : (int?)null;
        }

        private static int? ReadVersion(string file)
        {
            return Version(ReadLines(file));
        }

        /// <summary>The charts of a timeline file, none where it is none.</summary>
        private static List<Chart> ReadCharts(string file)
        {
            var charts = new List<Chart>();
            string[] lines = ReadLines(file);
            if (Version(lines) == null) return charts;
            foreach (string line in lines)
            {
                string[] fields = line.Split('\t');
                int id;
                if (fields.Length == 3 && int.TryParse(fields[0], out id))
                {
                    charts.Add(new Chart { Id = id, Name = fields[1], InPlayList = fields[2] == "1" });
                }
            }
            return charts;
        }

        public string SelectFileDlg()
        {
            using (var dialog = new OpenFileDialog { Filter = "Timeline files (*.tlm;*.tlmz)|*.tlm;*.tlmz", Title = "Select Timeline File" })
            {
                if (dialog.ShowDialog() != DialogResult.OK) return string.Empty;
                SetCurrentTLMFile(dialog.FileName);
                return dialog.FileName;
            }
        }

        /// <summary>Makes the file current and reads its charts.</summary>
        public void SetCurrentTLMFile(string strTLMFileName)
        {
            _file = strTLMFileName;
            _charts = ReadCharts(strTLMFileName);
        }

        public sbyte TestTLMFile(string strTLMFileName) { return ReadVersion(strTLMFileName) != null ? True : False; }

        public int GetTLMFileVersion(string strTLMFileName) { return ReadVersion(strTLMFileName) ?? 0; }

        public string ValidateTLMVersion(string strTLMFileName)
        {
            int version = GetTLMFileVersion(strTLMFileName);
            if (version <= ControlVersion) return string.Empty;
            return string.Format("The file {0} was saved by a newer version of the timeline program ({1}) than this control reads ({2}).", strTLMFileName, version, ControlVersion);
        }

        public int GetNumberBookmarks() { return _charts.Count; }

        public string GetBookmarkName(int bookmarkIndex) { return _charts[bookmarkIndex].Name; }

        public int GetChartID(int nBookmarkIndex) { return _charts[nBookmarkIndex].Id; }

        public sbyte IsBookmarkInPlayList(int nBookmarkIndex) { return _charts[nBookmarkIndex].InPlayList ? True : False; }

        public sbyte TestChart(string strTLMFileName, int nChartId)
        {
            return ReadCharts(strTLMFileName).Exists(chart => chart.Id == nChartId) ? True : False;
        }

        public void SetCurrentChartId(int nChartId) { _chartId = nChartId; }

        public void SetDrawBookmark() { _drawMode = "BOOKMARK"; }

        public void SetDrawPlayList() { _drawMode = "PLAYLIST"; }

        public void SetDrawFlagChart() { _drawMode = "FLAG"; }

        public void SetDrawBarChart() { _drawMode = "BAR"; }

        public string GetFocusEffect() { return _focusEffect; }

        public void SetFocusEffect(string strFocusEffect) { _focusEffect = strFocusEffect; }

        public string GetStepMode() { return _stepMode; }

        public void SetStepMode(string strStepMode) { _stepMode = strStepMode; }

        public void SetBroken(bool bBroken) { _broken = bBroken; }

        public sbyte IsChartBroken() { return _broken ? True : False; }

        public void SetFileMissing(bool bMissing) { _fileMissing = bMissing; }

        public sbyte IsFileMissing() { return _fileMissing ? True : False; }

        public void SetParentWnd(int hWnd) { _parentWnd = hWnd; }

        public void SetFocus(int hWnd) { _focusWnd = hWnd; }

        public void DrawStaticImage(int nDrawImage) { _staticImage = nDrawImage; }

        /// <summary>Opens the current chart of the current file, to be shown.</summary>
        public void OpenDocument() { _openChart = _charts.Find(chart => chart.Id == _chartId); }

        public void CloseDocument() { _openChart = null; }

        /// <summary>No caller shows the about box; there is nothing to show.</summary>
        public void AboutBox() { }

        public override string ToString()
        {
            return string.Format("chart {0} {1} of '{2}' focus '{3}' step '{4}' broken {5} missing {6} static image {7} parent {8} focus window {9} {10}",
                _chartId, _drawMode, _file, _focusEffect, _stepMode, _broken, _fileMissing, _staticImage, _parentWnd, _focusWnd,
                _openChart == null ? "closed" : "open '" + _openChart.Name + "'");
        }
    }
}
