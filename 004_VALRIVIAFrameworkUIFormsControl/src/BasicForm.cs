#region 機能説明
/*****************************************************************************

備考　：規約適用標準フォームクラス
　　　　コンポーネント一括変換およびスタイルの適用可能

*****************************************************************************/
#endregion
using System;
using System.IO;
using System.ComponentModel;
using VALRIVIA.Framework.Serialization;
using VALRIVIA.Framework.UI.Forms.Util;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.Util;
using VALRIVIA.Framework.Parameter;

namespace VALRIVIA.Framework.UI.Forms.Control
{
  /// <summary>
  /// 規約適用標準フォームクラスです。
  /// </summary>
  public class BasicForm : AbstractForm
  {
    /// <summary>
    /// Set from outside through the User property; nothing in this class reads it.
    /// </summary>
    private User _user;
    /// <summary>
    /// Deserialized culture settings, cached after the first successful load so later LoadResource
    /// calls skip the file; it can also be preset through CultureEntity before the form loads.
    /// </summary>
    private CultureEntity _cultureEntity;
    /// <summary>
    /// Deserialized style settings, cached like the culture settings so the style file is read at
    /// most once successfully per form instance.
    /// </summary>
    private StyleCollection _styleCollection;

    /// <summary>
    /// コンストラクタです。
    /// </summary>
    public BasicForm()
      : base()
    {
      // Matches the DefaultValue attribute below, so the designer treats this value as the default
      // and does not serialize it.
      StyleApplicableTarget = ApplicableTarget.FormsAndComponents;
    }

    /// <summary>
    /// スタイル適用対象を取得または設定します。
    /// </summary>
    [DefaultValue(ApplicableTarget.FormsAndComponents)]
    public ApplicableTarget StyleApplicableTarget { get; set; }

    /// <summary>
    /// ユーザー情報を取得または設定します。
    /// </summary>
    public User User { get { return _user; } set { _user = value; } }

    /// <summary>
    /// ローカリゼーション情報を取得または設定します。
    /// </summary>
    protected CultureEntity CultureEntity { get { return _cultureEntity; } set { _cultureEntity = value; } }

    /// <summary>
    /// リソースを読み込みます。
    /// コントロールマネージャ、ステータスストリップマネージャ、メッセージマネージャのリソースに値を読み込みます。
    /// </summary>
    protected override void LoadResource()
    {
      // 初期化
      if (_cultureEntity == null)
      {
        // パスの初期化
        string filePath = AppUtils.GetAppSetting("culture");
        // A configured path is joined to the application path unless its second character is a
        // colon, so "conf\c.xml" becomes relative to the application while "D:\c.xml" is kept as
        // is.
        if (filePath != null &&
          filePath.Length > 1 &&
          filePath.Substring(1, 1) != ":")
        {
          filePath = Path.Combine(AppUtils.GetAppPath(), filePath);
        }
        // A missing or empty "culture" setting falls back to config\culture.xml under the
        // application path.
        if (string.IsNullOrEmpty(filePath))
        {
          filePath = string.Format(@"{0}\config\culture.xml", AppUtils.GetAppPath());
        }
        // If the file does not exist the field stays null, no resources are applied, and the next
        // call tries the file again.
        if (File.Exists(filePath))
        {
          XmlFileSerializer<CultureEntity> serializer = new XmlFileSerializer<CultureEntity>();
          _cultureEntity = serializer.Deserialize(String.Format(filePath));
        }
      }
      // コントロールのリソース設定
      if (_cultureEntity != null
        && _cultureEntity.ControlResource != null)
      {
        // The resource must be assigned before Load, which pushes it to the controls collected by
        // ChildControls.
        ControlManager.Resource = _cultureEntity.ControlResource;
        ControlManager.Load();
      }
      // ステータスストリップのリソース設定
      if (_cultureEntity != null
        && _cultureEntity.StatusBarResource != null)
      {
        StatusStripManager.Resource = _cultureEntity.StatusBarResource;
        StatusStripManager.Load();
      }
      // メッセージ設定
      if (_cultureEntity != null
        && _cultureEntity.MessageResource != null)
      {
        // Messages only receive their resource here; there is no Load call for them.
        MessageManager.Resource = _cultureEntity.MessageResource;
      }
    }

    /// <summary>
    /// スタイルを読み込みます。
    /// スタイルを一括変更を行います。
    /// </summary>
    protected override void LoadStyle()
    {
      // 初期化
      if (_styleCollection == null)
      {
        // パスの初期化
        string filePath = AppUtils.GetAppSetting("style");
        // Same path rule as for the culture file: no colon in the second character means the path
        // is relative to the application.
        if (filePath != null &&
          filePath.Length > 1 &&
          filePath.Substring(1, 1) != ":")
        {
          filePath = Path.Combine(AppUtils.GetAppPath(), filePath);
        }
        if (string.IsNullOrEmpty(filePath))
        {
          filePath = string.Format(@"{0}\config\style.xml", AppUtils.GetAppPath());
        }
        if (File.Exists(filePath))
        {
          XmlFileSerializer<StyleCollection> serializer = new XmlFileSerializer<StyleCollection>();
          _styleCollection = serializer.Deserialize(String.Format(filePath));
        }
      }
      // コントロールのリソース設定
      if (_styleCollection != null)
      {
        // The target and the style must both be set before Load applies them to the child
        // controls.
        StyleManager.ApplicableTarget = StyleApplicableTarget;
        StyleManager.Style = _styleCollection;
        StyleManager.Load();
      }
    }
  }
}
