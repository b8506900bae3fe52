// Stand-in for AjaxControlToolkit's PasswordStrength meter: shows the strength of the target box's
// password as text above its left edge, and what it still lacks in the help label, as the user types.
function passwordStrength(settings) {
    var box = document.getElementById(settings.TargetControlID);
    var help = document.getElementById(settings.HelpStatusLabelID);
    var meter = document.createElement('span');
    // Out of the flow at the box's top-left corner, raised by its own height: above, on the left.
    meter.style.cssText = 'position: absolute; transform: translateY(-100%); white-space: nowrap;';
    box.parentNode.insertBefore(meter, box);

    // A part earns its weight in proportion to how far it reaches its target; a target of 0 is reached.
    function part(weight, have, target) {
        return target > 0 ? weight * Math.min(have, target) / target : weight;
    }

    function update() {
        var password = box.value, lacks = [];
        var lower = password.replace(/[^a-z]/g, '').length, upper = password.replace(/[^A-Z]/g, '').length;
        var digits = password.replace(/[^0-9]/g, '').length, symbols = password.length - lower - upper - digits;
        var weights = settings.CalculationWeightings.split(';').map(Number);
        var casing = settings.RequiresUpperAndLowerCaseCharacters && (lower === 0 || upper === 0) ? 0 :
            part(weights[2] / 2, lower, settings.MinimumLowerCaseCharacters) + part(weights[2] / 2, upper, settings.MinimumUpperCaseCharacters);
        var score = Math.floor(part(weights[0], password.length, settings.PreferredPasswordLength) +
            part(weights[1], digits, settings.MinimumNumericCharacters) + casing +
            part(weights[3], symbols, settings.MinimumSymbolCharacters) + 1e-9);

        function need(have, target, what) {
            if (have < target) lacks.push((target - have) + ' more ' + what);
        }
        need(password.length, settings.PreferredPasswordLength, 'characters');
        need(digits, settings.MinimumNumericCharacters, 'numeric');
        need(symbols, settings.MinimumSymbolCharacters, 'symbol');
        need(lower, settings.MinimumLowerCaseCharacters, 'lower case');
        need(upper, settings.MinimumUpperCaseCharacters, 'upper case');

        var descriptions = settings.TextStrengthDescriptions.split(';'), styles = settings.StrengthStyles.split(';');
        var level = Math.min(descriptions.length - 1, Math.floor(score * descriptions.length / 100));
        meter.className = password ? styles[level] : '';
        meter.textContent = password ? settings.PrefixText + descriptions[level] : '';
        help.textContent = password && lacks.length ? 'Still needed: ' + lacks.join(', ') : '';
    }

    box.addEventListener('input', update);
    update();
}
