/*
 * Wraps a KsWrapper for one domain and exposes its registration state, its registration dialog and
 * its registration data split into text blocks.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.Common
{
  public class KsModel : IKsModel
  {
    public bool IsRegistered => _wrapper.IsRegistered();

    private string _domain;

    private KsWrapper _wrapper;
    
    public KsModel(string domain)
    {
      _domain = domain;
      _wrapper = new KsWrapper(domain);
    }

    public List<string> RegInfo()
    {
      string regData = _wrapper.GetRegistrationData();
      // Splits the data at blank lines (CRLF CRLF) and drops empty blocks, then removes the second
      // block; for example "A\r\n\r\nB\r\n\r\nC" yields A and C.
      var filtered = regData.Split(new[] { "\r\n\r\n" }, StringSplitOptions.RemoveEmptyEntries).ToList();
      filtered.RemoveAt(1);
      KsModel m = new KsModel(_domain);
      // When the domain is not registered, the parsed blocks are discarded and a single localized
      // message is returned instead.
      if (!m.IsRegistered)
      {
        return new List<string> {QuareTix.PV.Main.Properties.Resources.RS_IhrProgrammIstNichtRegistriert};
      }
      return filtered;
    }

    public void ShowRegDialog()
    {
      _wrapper.ShowDialog();
    }
  }
}
