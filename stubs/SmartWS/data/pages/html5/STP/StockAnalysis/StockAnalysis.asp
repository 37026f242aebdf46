<html>
<head><title>Stock Analysis</title></head>
<body>
<h1>Stock Analysis</h1>
<p>A listed stock's price, valuation and financial ratios, for the symbol of the windows linked to this one.</p>
</body>
</html>
