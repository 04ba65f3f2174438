/*
 * Extends DateTimePicker with an empty state. A private flag marks the value as null, and while it
 * is set the base control is switched to a blank custom format so no date shows, even though
 * base.Value still holds a date. Format and CustomFormat are shadowed and stored in fields, so
 * ApplyFormat can rebuild the real display whenever the flag or a format setting changes. The
 * Value setter and the close-up and key handlers move between the two states, and the ValueChanged
 * override clears the flag when a date arrives while the control is empty.
 */
using System;
using System.Windows.Forms;

namespace CommonControlsLib.Controls
{
    /// <summary>
    /// 未入力(null)を扱える日付ピッカー
    /// </summary>
    public class CustomDateTimePicker : DateTimePicker
    {
        #region 列挙

        /// <summary>
        /// 独自の日付表示形式
        /// </summary>
        public enum OriginalFormatForDateValues
        {
            /// <summary>
            /// yyyy/MM/dd
            /// </summary>
            YYYYMMDD,
        }

        #endregion

        #region フィールド

        /// <summary>
        /// 未入力の表示に使う書式
        /// </summary>
        private const string NullCustomFormat = " ";

        /// <summary>
        /// 未入力か
        /// </summary>
        private bool _isNull;

        /// <summary>
        /// 未入力にしたことを通知中か
        /// </summary>
        private bool _isNullChanging;

        /// <summary>
        /// The designer's format settings are kept here because the base Format and CustomFormat
        /// are overwritten with the blank format while the control is empty. Long matches the base
        /// control's default.
        /// </summary>
        private DateTimePickerFormat _format = DateTimePickerFormat.Long;
        private string _customFormat;
        private OriginalFormatForDateValues _originalFormatForDate;

        #endregion

        #region プロパティ

        /// <summary>
        /// 日付(null で未入力。NullValueSupport が true の場合のみ null にできます)
        /// </summary>
        public new DateTime? Value
        {
            get
            {
                if (_isNull)
                {
                    return null;
                }
                return base.Value;
            }
            set
            {
                if (value == null)
                {
                    if (!NullValueSupport)
                    {
                        throw new ArgumentNullException("Value", "この日付は未入力にできません。");
                    }
                    // Returning when the control is already empty keeps repeated null assignments
                    // from raising ValueChanged again.
                    if (_isNull)
                    {
                        return;
                    }
                    // The flag is set before ApplyFormat so the blank format is chosen, and
                    // _isNullChanging stops the OnValueChanged override from clearing the flag
                    // while this notification runs.
                    _isNull = true;
                    ApplyFormat();
                    _isNullChanging = true;
                    try
                    {
                        OnValueChanged(EventArgs.Empty);
                    }
                    finally
                    {
                        _isNullChanging = false;
                    }
                }
                else
                {
                    bool wasNull = _isNull;
                    _isNull = false;
                    ApplyFormat();
                    if (base.Value != value.Value)
                    {
                        //変更時は基底クラスが ValueChanged を発生させる
                        base.Value = value.Value;
                    }
                    else if (wasNull)
                    {
                        // When the new date equals the date the base control already held,
                        // base.Value would raise nothing, so leaving the empty state is reported
                        // here. A date that was already shown and is set again raises no event.
                        OnValueChanged(EventArgs.Empty);
                    }
                }
            }
        }

        /// <summary>
        /// true の場合、未入力(null)を許可します。
        /// </summary>
        public bool NullValueSupport { get; set; } = true;

        /// <summary>
        /// 入力必須の項目か(デザイナーの設定値を保持するのみ。入力のチェックはフォーム側で行います)
        /// </summary>
        public bool CheckOfNotInput { get; set; }

        /// <summary>
        /// 項目の役割名(デザイナーの設定値を保持するのみ)
        /// </summary>
        public string Role { get; set; }

        /// <summary>
        /// Format が Custom で CustomFormat が空の場合に使う表示形式
        /// </summary>
        public OriginalFormatForDateValues OriginalFormatForDate
        {
            get { return _originalFormatForDate; }
            set
            {
                _originalFormatForDate = value;
                ApplyFormat();
            }
        }

        /// <summary>
        /// 表示形式
        /// </summary>
        public new DateTimePickerFormat Format
        {
            get { return _format; }
            set
            {
                _format = value;
                ApplyFormat();
            }
        }

        /// <summary>
        /// 独自書式(空の場合は OriginalFormatForDate の形式)
        /// </summary>
        public new string CustomFormat
        {
            get { return _customFormat; }
            set
            {
                _customFormat = value;
                ApplyFormat();
            }
        }

        #endregion

        #region メソッド

        /// <summary>
        /// 未入力か否かと設定された書式から、表示書式を基底クラスへ設定します。
        /// </summary>
        private void ApplyFormat()
        {
            if (_isNull)
            {
                base.Format = DateTimePickerFormat.Custom;
                base.CustomFormat = NullCustomFormat;
                //Mono は書式の変更だけでは再描画しない
                Invalidate();
                return;
            }

            // With Format set to Custom but no custom string, the pattern from
            // OriginalFormatForDate is used, so a non-empty picker never stays on an empty custom
            // format.
            if (_format == DateTimePickerFormat.Custom && string.IsNullOrEmpty(_customFormat))
            {
                base.CustomFormat = GetOriginalFormat(_originalFormatForDate);
            }
            else
            {
                base.CustomFormat = _customFormat;
            }
            base.Format = _format;
            Invalidate();
        }

        /// <summary>
        /// 独自の日付表示形式の書式文字列を返します。
        /// </summary>
        private static string GetOriginalFormat(OriginalFormatForDateValues value)
        {
            // The enum has a single member, so the case and default both return the same pattern.
            switch (value)
            {
                case OriginalFormatForDateValues.YYYYMMDD:
                default:
                    return "yyyy/MM/dd";
            }
        }

        #endregion

        #region イベント

        /// <summary>
        /// 未入力の状態で利用者が日付を変更した場合は入力ありにします。
        /// </summary>
        protected override void OnValueChanged(EventArgs eventargs)
        {
            // A change that arrives while the control is empty, and is not raised by the null
            // setter, comes from the user or from base.Value. The date is therefore shown again
            // before listeners run.
            if (_isNull && !_isNullChanging)
            {
                _isNull = false;
                ApplyFormat();
            }
            base.OnValueChanged(eventargs);
        }

        /// <summary>
        /// 未入力の状態でカレンダーを閉じた場合は、表示中の日付を入力します。
        /// </summary>
        protected override void OnCloseUp(EventArgs eventargs)
        {
            if (_isNull)
            {
                // The calendar left its date in base.Value. Assigning it through Value takes the
                // non-null path, which restores the format and raises ValueChanged even when the
                // date is unchanged.
                Value = base.Value;
            }
            base.OnCloseUp(eventargs);
        }

        /// <summary>
        /// Delete / BackSpace で未入力にします(NullValueSupport が true の場合)。
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Delete and Backspace empty the control only when NullValueSupport is true, and
            // Handled marks the key as consumed. base.OnKeyDown runs in both cases.
            if (NullValueSupport && (e.KeyCode == Keys.Delete || e.KeyCode == Keys.Back))
            {
                Value = null;
                e.Handled = true;
            }
            base.OnKeyDown(e);
        }

        #endregion
    }
}
