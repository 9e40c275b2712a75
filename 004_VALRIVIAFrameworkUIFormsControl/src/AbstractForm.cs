#region 機能説明
/*****************************************************************************

備考　：標準フォームクラス（抽象クラス）

*****************************************************************************/
#endregion

using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Util;

namespace VALRIVIA.Framework.UI.Forms.Control {
  /// <summary>
  /// 標準フォーム (抽象クラス) です。
  /// </summary>
  [ToolboxBitmap(typeof(System.Windows.Forms.Form))]
  public abstract class AbstractForm : Form {
    #region 変数

    private const int CS_NOCLOSE = 0x200;
    private const int CS_DROPSHADOW = 0x20000;

    private bool _refreshControls = true;
    private ControlMappingCollection _childControls;
    private bool _closeBox = true;
    private bool _dropShadow;
    private bool _savePosition;
    private bool _autoSizingGrip;
    private PositionManager _positionManager;
    private ControlManager _controlManager;
    private StatusStripManager _statusStripManager;
    private MessageManager _messageManager;
    private StyleManager _styleManager;

    #endregion

    #region プロパティ

    /// <summary>
    /// フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。
    /// </summary>
    [Category("フレームワーク拡張")]
    [Description("フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。")]
    public ControlMappingCollection ChildControls {
      get {
        // The list is rebuilt whenever a control was added or removed, and the form itself is
        // added with an empty key so it sorts first. Managers created earlier keep the collection
        // they were given and do not see a rebuild.
        if (_refreshControls || _childControls == null) {
          // Keys join zero-padded tab indexes from each level, so a control with TabIndex 2 inside
          // a container with TabIndex 5 gets the key "005.002".
          _childControls = GetControlMappingCollection(string.Empty, this);
          _childControls.Add(new ControlMapping(string.Empty, this));
          _childControls.Sort();
        }
        return _childControls;
      }
    }

    /// <summary>
    /// フォームのキャプション バーに閉じるボタンを表示するかどうかを示す値を取得または設定します。
    /// </summary>
    /// <remarks>
    /// デフォルトは true です。
    /// </remarks>
    /// <value>
    /// フォームのキャプション バーに閉じるボタンを表示する場合は true。
    /// 表示しない場合は false。
    /// </value>
    [Category("フレームワーク拡張")]
    [Description("フォームのキャプション バーに閉じるボタンを表示するかどうかを示す値を取得または設定します。")]
    [DefaultValue(true)]
    public bool CloseBox {
      get {
        return this._closeBox;
      }
      set {
        this._closeBox = value;
      }
    }

    /// <summary>
    /// フォームを影付き表示するかどうかを示す値を取得または設定します。
    /// </summary>
    /// <remarks>
    /// デフォルトは false です。
    /// </remarks>
    /// <value>
    /// フォームを影付きで表示する場合は true。表示しない場合は false。
    /// </value>
    [Category("フレームワーク拡張")]
    [Description("フォームを影付き表示するかどうかを示す値を取得または設定します。")]
    [DefaultValue(false)]
    public bool DropShadow {
      get {
        return this._dropShadow;
      }
      set {
        this._dropShadow = value;
      }
    }

    /// <summary>
    /// フォームを作成するために必要な CreateParams を取得します。
    /// </summary>
    /// <value>
    /// フォームを作成するために必要な CreateParams。
    /// </value>
    [Category("フレームワーク拡張")]
    [Browsable(false)]
    protected override CreateParams CreateParams {
      get {
        CreateParams createParams = base.CreateParams;
        // Class styles are read only when the window handle is created, so changing CloseBox or
        // DropShadow after that has no effect until the handle is recreated.
        if (!CloseBox) {
          createParams.ClassStyle |= CS_NOCLOSE;
        }
        // The shadow is requested only when visual styles are available.
        if (System.Windows.Forms.VisualStyles.VisualStyleRenderer.IsSupported
          && DropShadow) {
          createParams.ClassStyle |= CS_DROPSHADOW;
        }
        return createParams;
      }
    }

    /// <summary>
    /// コントロールの座標情報の読み込み及び保存を行うかどうかを示す値を取得または設定します。
    /// </summary>
    /// <remarks>
    /// デフォルトは false です。
    /// </remarks>
    /// <value>
    /// コントロールの座標情報の読み込み及び保存を行う場合は true。
    /// 行わない場合は false。
    /// </value>
    [Category("フレームワーク拡張")]
    [Description("コントロールの座標情報の読み込み及び保存を行うかどうかを示す値を取得または設定します。")]
    [DefaultValue(false)]
    public bool SavePosition {
      get {
        return this._savePosition;
      }
      set {
        this._savePosition = value;
      }
    }

    /// <summary>
    /// 座標マネージャを取得します。
    /// </summary>
    /// <value>
    /// 座標マネージャ。
    /// </value>
    [Category("フレームワーク拡張")]
    [Browsable(false)]
    protected PositionManager PositionManager {
      get {
        if (_positionManager == null) {
          _positionManager = new PositionManager(ChildControls);
        }
        return _positionManager;
      }
    }

    /// <summary>
    /// フォームの境界線スタイルに従い自動的にサイズ変更ハンドル (グリップ) をコントロールの右下端に表示するかどうかを示す値を取得または設定します。
    /// </summary>
    /// <remarks>
    /// デフォルトは false です。
    /// </remarks>
    /// <value>
    /// フォームの境界線スタイルに従い自動的にサイズ変更ハンドル (グリップ) をコントロールの右下端に表示する場合は true。
    /// 表示しない場合は false。
    /// </value>
    [Category("フレームワーク拡張")]
    [Description("フォームの境界線スタイルに従い自動的にサイズ変更ハンドル (グリップ) をコントロールの右下端に表示するかどうかを示す値を取得または設定します。")]
    [DefaultValue(false)]
    public bool AutoSizingGrip {
      get {
        return this._autoSizingGrip;
      }
      set {
        this._autoSizingGrip = value;
      }
    }

    /// <summary>
    /// コントロールマネージャを取得します。
    /// </summary>
    /// <value>
    /// コントロールマネージャ。
    /// </value>
    [Category("フレームワーク拡張")]
    [Browsable(false)]
    protected ControlManager ControlManager {
      get {
        if (_controlManager == null) {
          _controlManager = new ControlManager(ChildControls);
        }
        return _controlManager;
      }
    }

    /// <summary>
    /// ステータスストリップマネージャを取得します。
    /// </summary>
    /// <value>
    /// ステータスストリップマネージャ。
    /// </value>
    [Category("フレームワーク拡張")]
    [Browsable(false)]
    protected StatusStripManager StatusStripManager {
      get {
        if (_statusStripManager == null) {
          _statusStripManager = new StatusStripManager(ChildControls);
        }
        return _statusStripManager;
      }
    }

    /// <summary>
    /// メッセージマネージャを取得します。
    /// </summary>
    /// <value>
    /// メッセージマネージャ。
    /// </value>
    [Category("フレームワーク拡張")]
    [Browsable(false)]
    protected MessageManager MessageManager {
      get {
        if (_messageManager == null) {
          _messageManager = new MessageManager(this);
        }
        return _messageManager;
      }
    }

    /// <summary>
    /// スタイルマネージャを取得します。
    /// </summary>
    /// <value>
    /// スタイルマネージャ。
    /// </value>
    [Category("フレームワーク拡張")]
    [Browsable(false)]
    protected StyleManager StyleManager {
      get {
        if (_styleManager == null) {
          _styleManager = new StyleManager(ChildControls);
        }
        return _styleManager;
      }
    }
    #endregion

    #region イベント

    /// <summary>
    /// Load イベントを発生させます。
    /// </summary>
    /// <param name="e">
    /// イベントデータを格納している EventArgs。
    /// </param>
    protected override void OnLoad(EventArgs e) {
      base.OnLoad(e);
      // Load order: styles first, then saved positions, then the sizing grip, then localized
      // texts. An exception in any step is traced and the remaining steps are skipped, but the
      // form still opens.
      try {
        //スタイルの読み込み
        LoadStyle();
        //座標の読み込み
        if (SavePosition) PositionManager.Load();
        //サイズ変更ハンドルの表示
        if (AutoSizingGrip) ChangeSizingGrip();
        //リソースの読み込み
        LoadResource();
      } catch (Exception ex) {
        System.Diagnostics.Trace.TraceError(ex.ToString());
      }
    }

    /// <summary>
    /// Closed イベントを発生させます。
    /// </summary>
    /// <param name="e">
    /// イベントデータを格納している EventArgs。
    /// </param>
    protected override void OnClosed(EventArgs e) {
      // Positions are saved before base.OnClosed runs, while the controls still exist. A failure
      // is only traced and never stops the close.
      try {
        //座標の保存
        if (SavePosition) PositionManager.Save();
      } catch (Exception ex) {
        System.Diagnostics.Trace.TraceError(ex.ToString());
      }
      //フォームを閉じる
      base.OnClosed(e);
    }


    /// <summary>
    /// ControlAdded イベントを発生させます。
    /// </summary>
    /// <param name="e">
    /// イベントデータを格納している ControlEventArgs。
    /// </param>
    /// <remarks>
    /// ChildContorols プロパティの再生成のフラグを立てます。
    /// </remarks>
    protected override void OnControlAdded(ControlEventArgs e) {
      base.OnControlAdded(e);
      //コントロールの追加
      _refreshControls = true;
    }

    /// <summary>
    /// ControlRemoved イベントを発生させます。
    /// </summary>
    /// <param name="e">
    /// イベントデータを格納している ControlEventArgs。
    /// </param>
    /// <remarks>
    /// ChildContorols プロパティの再生成のフラグを立てます。
    /// </remarks>
    protected override void OnControlRemoved(ControlEventArgs e) {
      base.OnControlRemoved(e);
      //コントロールの削除
      _refreshControls = true;
    }

    #endregion

    #region メソッド

    /// <summary>
    /// ChildControls プロパティの値を再帰的に生成して返します。
    /// </summary>
    /// <param name="key">
    /// 生成するキーの上位キー
    /// </param>
    /// <param name="parent">
    /// 探索するコントロール。
    /// </param>
    /// <returns>
    /// 再帰的に生成した ControlMappingCollection。
    /// </returns>
    protected virtual ControlMappingCollection GetControlMappingCollection(string key, System.Windows.Forms.Control parent) {
      ControlMappingCollection controls = new ControlMappingCollection();
      foreach (System.Windows.Forms.Control control in parent.Controls) {
        // Containers are added before their children, so a parent's key always comes before its
        // children's keys.
        if (control.Controls.Count > 0) {
          controls.Add(new ControlMapping(MakeControlMappingKey(key, control.TabIndex), control));
          controls.AddRange(GetControlMappingCollection(MakeControlMappingKey(key, control.TabIndex), control));
        } else {
          controls.Add(new ControlMapping(MakeControlMappingKey(key, control.TabIndex), control));
        }
      }
      return controls;
    }

    /// <summary>
    /// GetControlMappingCollection メソッドで使用するキーを生成して返します。
    /// </summary>
    /// <param name="key">
    /// 生成するキーの上位キー
    /// </param>
    /// <param name="index">
    /// インデックスの番号。
    /// </param>
    /// <returns>
    /// キーの文字列。
    /// </returns>
    private string MakeControlMappingKey(string key, int index) {
      // Child keys are prefixed with the parent key and a dot; the top level has no prefix.
      if (!string.IsNullOrEmpty(key)) key += ".";
      // The "000" format keeps string order equal to numeric order for tab indexes from 0 to 999.
      // Duplicate tab indexes under one parent give duplicate keys.
      return key + index.ToString("000");
    }

    /// <summary>
    /// サイズ変更ハンドル (グリップ) を表示します。
    /// </summary>
    protected virtual void ChangeSizingGrip() {
      // Only resizable border styles keep the status strip grip; every other style turns it off.
      // Nothing happens when there is no status strip.
      switch (FormBorderStyle) {
        case FormBorderStyle.Sizable:
        case FormBorderStyle.SizableToolWindow: break;
        default:
          if (StatusStripManager.StatusStrip != null) StatusStripManager.StatusStrip.SizingGrip = false;
          break;
      }
    }

    /// <summary>
    /// リソースを読み込みます。
    /// </summary>
    protected virtual void LoadResource() { }

    /// <summary>
    /// スタイルを読み込みます。
    /// </summary>
    protected virtual void LoadStyle() { }
    #endregion

    #region バリデーション
    // -----------------------------------------

    /// <summary>
    /// フォームに関連付けられているすべてのバリデーション コントロールのコレクションを取得します。
    /// </summary>
    /// <value>
    /// 現在フォームに関連付けられている、すべてのバリデーション コントロールのコレクション。
    /// </value>
    public ValidatorCollection Validators {
      get {
        if (_validators == null) {
          _validators = new ValidatorCollection();
        }
        return _validators;
      }
    }

    /// <summary>
    /// フォームに含まれているすべてのバリデーション コントロールが成功したかどうかを示す値を取得します。
    /// </summary>
    /// <value>
    /// すべてのバリデータが成功した場合は true。失敗したバリデータがあった場合は false。
    /// </value>
    /// <exception cref="ApplicationException">
    /// 検証がまだ行われていません。
    /// </exception>
    public bool IsValid {
      get {
        // Reading IsValid before either Validate overload has run throws, so "no check yet" is
        // never taken as success.
        if (!_validated) {
          throw new ApplicationException("検証が行われる前に IsValid プロパティが呼び出されます。");
        }
        // With no validators registered, the form counts as valid after Validate.
        if (_validators != null) {
          ValidatorCollection validatorList = Validators;
          int count = validatorList.Count;
          for (int i = 0; i < count; i++) {
            if (!validatorList[i].IsValid) {
              return false;
            }
          }
        }
        return true;
      }
    }

    /// <summary>
    /// フォームのバリデーション コントロールが設定されたすべての検証ルールに対して、入力コントロールの内容の検証を試みます。
    /// </summary>
    public virtual void Validate() {
      _validated = true;
      if (_validators != null) {
        // Every validator runs, even after one fails, so each one updates its own state.
        for (int i = 0; i < Validators.Count; i++) {
          Validators[i].Validate();
        }
      }
    }

    /// <summary>
    /// フォーム上の指定したバリデーション グループのすべてのバリデーション コントロールが設定されたすべての検証ルールに対して、入力コントロールの内容の検証を試みます。
    /// </summary>
    /// <param name="validationGroup">
    /// 検証するバリデーション コントロールをグループ化し識別するための名前。
    /// </param>
    public virtual void Validate(string validationGroup) {
      _validated = true;
      if (_validators != null) {
        ValidatorCollection validatorList = GetValidators(validationGroup);
        // An empty group that matches every validator is the same as validating all of them, so it
        // uses the full pass.
        if (string.IsNullOrEmpty(validationGroup)
          && Validators.Count == validatorList.Count) {
          Validate();
        } else {
          for (int i = 0; i < validatorList.Count; i++) {
            validatorList[i].Validate();
          }
        }
      }
    }

    /// <summary>
    /// 指定したバリデーション グループに属する、フォーム上のすべてのバリデーション コントロールのコレクションを取得します。
    /// </summary>
    /// <param name="validationGroup">
    /// 取得するバリデーション コントロールをグループ化し識別するための名前。
    /// </param>
    /// <returns>
    /// 指定したバリデーション グループに属する、フォーム上のすべてのバリデーション コントロールを含む、ValidatorCollection オブジェクト。
    /// </returns>
    public ValidatorCollection GetValidators(string validationGroup) {
      // A null group is treated as the empty group.
      if (validationGroup == null) {
        validationGroup = string.Empty;
      }
      ValidatorCollection validatorsInGroup = new ValidatorCollection();
      if (_validators != null) {
        for (int i = 0; i < Validators.Count; i++) {
          BaseValidator validator = Validators[i] as BaseValidator;
          if (validator != null) {
            // Group names are compared by ordinal, so case matters.
            if (String.Compare(validator.ValidationGroup, validationGroup, StringComparison.Ordinal) == 0) {
              validatorsInGroup.Add(validator);
            }
          } else {
            // Validators that are not a BaseValidator have no group, so they belong only to the
            // empty group.
            if (validationGroup.Length == 0) {
              validatorsInGroup.Add(Validators[i]);
            }
          }
        }
      }
      return validatorsInGroup;
    }

    /// <summary>
    /// <see cref="Validators"/> プロパティのコレクション
    /// </summary>
    private ValidatorCollection _validators;

    /// <summary>
    /// true であれば検証が行われたことになる
    /// </summary>
    private bool _validated;
    #endregion

    #region フォーカス

    /// <summary>
    /// アプリケーションにフォアグラウンド状態を要求します。
    /// この要求を受け入れるかどうかは、Windows で制御されます。
    /// </summary>
    protected void BringToForeground() {
      uint pid = 0u;

      // ウインドウハンドルから、スレッドを取得する
      uint appThread = Win32Api.GetWindowThreadProcessId(Handle, out pid);
      uint foreThread = Win32Api.GetWindowThreadProcessId(
        Win32Api.GetForegroundWindow(),
        out pid);

      // ウインドウにフォーカスを要求する
      Win32Api.SetForegroundWindow(Handle);

      // When this window and the foreground window run on different threads, their input is joined
      // only for the BringWindowToTop call. The finally block always detaches it again, even if
      // that call throws.
      try {
        // ターゲットのスレッドへアタッチする。
        if (appThread != foreThread) {
          Win32Api.AttachThreadInput(appThread, foreThread, true);
        }
        Win32Api.BringWindowToTop(Handle);
      } finally {
        if (appThread != foreThread) {
          Win32Api.AttachThreadInput(appThread, foreThread, false);
        }
      }
    }

    #endregion

    }
}
