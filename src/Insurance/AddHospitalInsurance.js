// The Hospital Insurance page's client side: messages, views, pickers, number and mobile fields, the insurance dialog.

// Mono names the repeater footer's elements rprtHospInsurance_ctl02_X where .NET names them rprtHospInsurance_X,
// the ids that the server's scripts select: such a selector that finds nothing takes the footer's element X.
(function ($) {
    var init = $.fn.init;
    $.fn.init = function (selector, context, root) {
        if (typeof selector === 'string' && /^#rprtHospInsurance_\w+$/.test(selector) && !document.getElementById(selector.substring(1))) {
            selector = footer(selector.substring('#rprtHospInsurance_'.length)).get(0) || selector;
        }
        return new init(selector, context, root);
    };
    $.fn.init.prototype = $.fn;
})(jQuery);

// An element of the repeater's entry row (its footer) by its server id.
function footer(id) {
    return $('[name^="rprtHospInsurance$"][name$="$' + id + '"]').last();
}

function ShowError(kind, message) {
    var box = $('#divMessage');
    if (box.length === 0) {
        box = $('<div id="divMessage" role="alert"></div>').appendTo('body');
    }
    box.stop(true, true).attr('class', 'msg' + kind).text(message).show().delay(6000).fadeOut('slow');
}

// The client's checks of the header, then the server's Save.
function Checkvalidation() {
    var mandatory = [['txtInsurance', 'Select any policy'], ['txtPremium', 'Premium amount cannot be blank'],
        ['txtMaxLimit', 'Maximum limit cannot be blank'], ['txtName', 'Enter beneficiary name.'],
        ['txtMobile', 'Enter beneficiary mobile no. '], ['txtAdd1', 'Enter beneficiary address ']];
    for (var i = 0; i < mandatory.length; i++) {
        if ($.trim($('#' + mandatory[i][0]).val()) === '') {
            ShowError('Warning', mandatory[i][1]);
            $('#' + mandatory[i][0]).focus();
            return false;
        }
    }
    $('#btnSave').click();
    return true;
}

// The Search view: the search fields and the history, with Add to go back.
function ChagePageView() {
    $('#PageSearch').show();
    $('#tblMembers').hide();
    $('#btnBack').hide();
    $('#btnAdd').show();
}

// The Search view again after a search.
function ChagePageView1() {
    ChagePageView();
}

// The entry view: the members' grid, with Search.
function changeToPageLoadView() {
    $('#PageSearch').hide();
    $('#tblMembers').show();
    $('#btnAdd').hide();
    $('#btnBack').show();
}

// The relation's pick list: the name goes into txtRelation, the code into hdnFootRelation.
function LoadRelation() {
    $.getJSON('Relations.ashx', function (relations) {
        footer('txtRelation').autocomplete({
            source: relations,
            minLength: 0,
            select: function (event, ui) {
                footer('hdnFootRelation').val(ui.item.value);
                $(this).val(ui.item.label);
                return false;
            },
            focus: function () { return false; }
        }).on('focus', function () { $(this).autocomplete('search', ''); });
    });
}

// Date pickers of the search dates.
function DateFunction() {
    $('#txtFromDate, #txtToDate').datepicker({ dateFormat: 'dd/mm/yy', changeMonth: true, changeYear: true });
}

// The date of birth's picker; the age follows the date.
function Datepicker() {
    footer('txtDOB').datepicker({ dateFormat: 'dd/mm/yy', changeMonth: true, changeYear: true, maxDate: 0, yearRange: '-120:+0',
        onSelect: SetAge }).on('change', SetAge);
}

function SetAge() {
    var dob;
    try {
        dob = $.datepicker.parseDate('dd/mm/yy', footer('txtDOB').val());
    } catch (e) {
        return;
    }
    if (!dob) return;
    var now = new Date(), age = now.getFullYear() - dob.getFullYear();
    if (now.getMonth() < dob.getMonth() || (now.getMonth() === dob.getMonth() && now.getDate() < dob.getDate())) age--;
    footer('txtAge').val(age);
}

// A mobile number has ten digits.
function CheckingMobNo(event) {
    var field = event.target || event.srcElement;
    if (field.value !== '' && !/^\d{10}$/.test(field.value)) {
        ShowError('Warning', 'Please enter a valid mobile number');
        field.focus();
    }
}

function CheckingMobNo2(event) {
    return onlyKeys(event, /[0-9]/);
}

// An amount with the hospital's decimal places.
function ValidateNumber(element) {
    var value = parseFloat(element.value);
    element.value = isNaN(value) ? '' : value.toFixed(parseInt($('#hdnHocDecimal').val(), 10) || 0);
}

function isNumberKey(event) {
    var field = event.target || event.srcElement;
    return onlyKeys(event, field.value.indexOf('.') < 0 ? /[0-9.]/ : /[0-9]/);
}

function numOnly(event) {
    return onlyKeys(event, /[0-9]/);
}

function onlyKeys(event, allowed) {
    var key = event.which || event.keyCode;
    if (key < 32 || allowed.test(String.fromCharCode(key))) return true;
    if (event.preventDefault) event.preventDefault();
    return false;
}

$(document).on('click', '#btnInsurance', function () {
    $('#divInsuranceOpen').dialog({ title: 'Insurance', width: 760, modal: true, appendTo: '#form1' }).dialog('open');
    __doPostBack('btnInsuranceSelector', '');
});

// Ticking an insurance selects its policy number and closes the dialog.
$(document).on('change', '#divInsuranceOpen .chk', function () {
    if (!this.checked) return;
    var row = $(this).closest('tr');
    $('#txtInsurance').val($.trim(row.find('[id=lblpolicyno]').text()));
    $('#hdnInsSlno').val(row.find('[name$="$hdninsslno1"]').val());
    $('#divInsuranceOpen').dialog('close');
});

// A dependent names a relation; the self has none.
$(document).on('change', '[name^="rprtHospInsurance$"][name$="$chkDependent"]', function () {
    footer('txtRelation').prop('disabled', !this.checked);
    if (!this.checked) {
        footer('txtRelation').val('');
        footer('hdnFootRelation').val('');
    }
});

// New Insurance: registers an insurance under the entry's unique number in the #Addpolicyop frame.
$(document).on('click', '#btnNewInsurance', function () {
    $('#divInsuranceOpen').dialog('close');
    $('#Addpolicyop').attr('src', 'AddInsuranceRegistration.aspx?UniqueNo=' + encodeURIComponent($('#hdnRandomNo').val())).show();
});

// The frame saved a registration under uniqueNo: the list now holds it.
function InsuranceRegistered(uniqueNo) {
    $('#Addpolicyop').hide().attr('src', 'about:blank');
    $('#hdnActiveUniqueNo').val(uniqueNo);
    __doPostBack('btbindinsurancegrid', '');
}
