<html>
<head><title>Stock Focus: Right Benefits {symbol}</title></head>
<body>
<h1>Right Benefits: {symbol}</h1>
<p>The dividends (XD date, payment date, baht per share) and the rights of the company's warrants.</p>
<table>
{right_benefit}</table>
</body>
</html>
