/*
 * Diagnoses one mispronounced phoneme in a scoring result and reports it through a callback; the
 * constructor does all the work. It copies the result's words into m_wordsList, looks only at the
 * first word's mispron list, and picks its highest-confidence type-3 entry. That entry is matched
 * against the global PaperMisprons list, which is downloaded on first need. On a match the entry
 * is stored on the shared PaperMispron and the callback gets it with the word list. Any empty or
 * missing step ends quietly with no callback.
 */
using Newtonsoft.Json;
using ST.Common.ToolsHelper;
using ST.Common.WebApi;
using ST.Models.Api;
using ST.Models.Score;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ST.Common.Diagnosis
{
    /// <summary>
    /// 音素诊断
    /// </summary>
    public class PhonemeDiagnosisWork
    {
        private List<WordsItem> m_wordsList;
        public PhonemeDiagnosisWork(ScoreRoot scoreRoot, Action<PaperMispron, List<WordsItem>> callBack)
        {
            // The JSON round trip converts the result's words into a new List of WordsItem.
            string json = JsonConvert.SerializeObject(scoreRoot.result.words);
            m_wordsList = JsonHelper.FromJson<List<WordsItem>>(json);

            if (m_wordsList == null)
                return;

            if (m_wordsList.Count <= 0)
                return;

            if (m_wordsList[0].mispron == null)
                return;

            if (m_wordsList[0].mispron.Count <= 0)
                return;

            AnalysisMispron(m_wordsList[0].mispron, callBack);
        }

        private void AnalysisMispron(List<Mispron> mispron, Action<PaperMispron, List<WordsItem>> callBack)
        {
            GeneratePaperMisprons();
            if (GlobalUser.PaperMisprons == null)
                return;

            // Example: entries of type 1 with confidence 0.9, type 3 with 0.7 and type 3 with 0.5
            // give the 0.7 entry.
            var targetMispron = mispron.OrderByDescending(m => m.confidence).Where(m => m.type == 3).FirstOrDefault();
            if (targetMispron == null) return;

            // A missing threshold counts as 0. Example: threshold 0.6 with confidence 0.7 matches,
            // and threshold 0.8 does not.
            var paperMispron = GlobalUser.PaperMisprons.FirstOrDefault(p => p.original_phonetic == targetMispron.mistaken && p.target_phonetic == targetMispron.standard && (p.threshold ?? 0) <= targetMispron.confidence);
            if (paperMispron == null) return;

            // This writes to an item of the global list, so the value stays there for later
            // readers.
            paperMispron.CurrentMispron = targetMispron;


            if (callBack != null)
                callBack(paperMispron, m_wordsList);
        }

        private void GeneratePaperMisprons()
        {
            // The list is downloaded at most once per success; after a failed request it stays
            // null and the next call asks again.
            if (GlobalUser.PaperMisprons != null)
                return;

            var type = ApiType.GetPaperMisprons;
            var respCode = WebApiProxy.GetHtmlRespInfo(type, GlobalUser.USER.Token);
            if (respCode.retCode != (int)CmdAck.E_OK)
                return;

            GlobalUser.PaperMisprons = JsonHelper.FromJson<List<PaperMispron>>(respCode.retData);
        }
    }
}
